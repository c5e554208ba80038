' Defines a pluggable message processor that works on Mapi.NET sessions, stores, folders and
' messages on a source side and a target side. Each processor names the hooks it takes part in
' through MethodsToCall, exposes SequenceNumber as an ordering value, and must be disposable.
Imports Mapi.NET
Public Interface IMessageProcessor
    Inherits IDisposable

    ReadOnly Property SequenceNumber As Integer
    ''' <summary>
    ''' InitSourceMapiStoreData, InitTargetMapiStoreData and PostMessageCopy have no matching member
    ''' in this interface.
    ''' </summary>
    ReadOnly Property MethodsToCall As CallableMethods()
    Sub InitializeSource(ByVal sourceSession As Session, ByVal sourceStore As Store)
    Sub InitializeTarget(ByVal TargetSession As Session, ByVal TargetStore As Store)
    Function AllowCopy(ByVal sourceFolder As Folder, ByVal msg As Message) As Boolean
    Function ModifySourceMessage(ByVal sourceFolder As Folder, ByVal msg As Message) As Boolean
    Function ModifyTargetMessage(ByVal targetFolder As Folder, ByVal msg As Message) As Boolean
    ''' <summary>
    ''' msgFile is passed ByRef, so an implementation can change the file path the caller sees
    ''' afterwards.
    ''' </summary>
    Function AddMessageToSource(ByVal sourceFolder As Folder, ByRef msgFile As String) As Boolean
    Function AddMessageToTarget(ByVal targetFolder As Folder, ByRef msgFile As String) As Boolean
    Function ExtractMessage(ByVal sourceFolder As Folder, ByVal msg As Message, ByRef SaveLocationAndFilename As String) As Boolean
    Function DeleteSourceMessage(ByVal sourceFolder As Folder, ByVal msg As Message) As Boolean
    Function ModifySourceFolder(ByVal sourceFolder As Folder) As Boolean
    Function ModifyTargetFolder(ByVal targetFolder As Folder) As Boolean
    Sub Configure()
    Property Enabled As Boolean
    ReadOnly Property Description As String
    ReadOnly Property Name As String
End Interface
