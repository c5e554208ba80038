Imports Mapi.NET

''' <summary>
''' The folder ID value is stored as a string since the ID value is different depending upon context
''' if processing private store folders the ID represents the 24bit message store entry ID of the folder
''' host store. HOWEVER if this value is provided to the public folder store, it represents the 48bit 
''' public folder ID.
''' </summary>
Public Class DelegateDetailRecord
    ''' <summary>
    ''' Gives empty strings and an empty list rather than Nothing.
    ''' </summary>
    Public Sub New()
        Me.New(String.Empty, String.Empty)
    End Sub

    Public Sub New(ByVal folderPath As String, ByVal folderID As String)
        Me.New(folderPath, folderID, New List(Of Wrappers.AccessControlEntry))
    End Sub

    Public Sub New(ByVal folderPath As String, ByVal folderID As String, ByVal folderPermissions As List(Of Wrappers.AccessControlEntry))
        Me.FolderPath = folderPath
        Me.FolderID = folderID
        Me.FolderPermissions = folderPermissions
    End Sub


    Public Property FolderID As String
    Public Property FolderPath As String
    ''' <summary>
    ''' The initializer is overwritten by the constructors, so the property holds whatever list
    ''' the last constructor received.
    ''' </summary>
    Public Property FolderPermissions As New List(Of Wrappers.AccessControlEntry)

End Class
