' The proxy protocol: requests (Method) and replies (Return) as they travel frozen over the mailslots, the errors they carry, and cmdlet calls turned into script text.
Imports System.Net
Imports System.Runtime.Serialization

Namespace Powershell
    ''' <summary>
    ''' A request to the proxy: the operation, who asked (CallerID and its process id), the session
    ''' it targets, and named parameters. MethodID is what the reply carries back as
    ''' OriginalMethodID.
    ''' </summary>
    <Serializable>
    Public Class Method
        ' Each request of the 030 worker shares the value of the request 031 sends it for that step.
        Public Enum Methods
            Connect
            Disconnect
            GetVersion
            ConfigureProxy
            ConnectToExchangePowershell
            ConnectToOffice365ExchangePowershell
            ConnectToOffice365MSOLPowershell
            ConnectToOffice365MSOL
            IsOffice365ExchangeConnected
            CloseExchangePowershell
            CloseMSOLPowershell
            SetPSVariable
            GetPSVariable
            ClearPSVariables
            ClearPSVariable
            RemovePSVariable
            Shutdown
            RunExchangePSScript
            RunMSOLPowershellScript
            ConnectToProxy
            DoVoid
            DoReturn
            PSGraphExe
            PSGraphSource
            SendFile
            StartPSGraphExeListener
            ConnectedExchange
            PasteFile
            ''' <summary>
            ''' The values are numbered implicitly, so inserting a member anywhere above shifts
            ''' every later value, including these aliases; both ends of the mailslot must use the
            ''' same order.
            ''' </summary>
            ClientConnect = ConnectToProxy
            ConnectExchangePowershell = ConnectToOffice365MSOLPowershell
            CloseExchangeSession = CloseMSOLPowershell
            CloseAllExchangeSessions = Shutdown
            SetVariable = SetPSVariable
            GetVariable = GetPSVariable
            ClearVariables = ClearPSVariables
            ClearVariable = ClearPSVariable
            RemoveVariable = RemovePSVariable
        End Enum

        Public Method As Methods
        ''' <summary>
        ''' A new id is created for each Method instance; a reply's OriginalMethodID must equal it
        ''' for ProxyClient to hand the reply to the waiting call.
        ''' </summary>
        Public MethodID As Guid = Guid.NewGuid
        Public CallerID As Guid
        ''' <summary>
        ''' Taken from the sending process when the request is built, not from the receiver.
        ''' </summary>
        Public CallerPID As Integer = Process.GetCurrentProcess.Id
        Public SessionID As Guid
        ''' <summary>
        ''' Typed as Object but created as a case-insensitive dictionary. ProxyClient casts it back
        ''' to Dictionary(Of String, Object) to add parameters, so "username" and "UserName" name
        ''' the same entry.
        ''' </summary>
        Public MethodParameters As Object = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ImmediateExecution As Boolean

        Public Sub New(method As Methods, callerID As Guid, immediateExecution As Boolean)
            Me.Method = method
            Me.CallerID = callerID
            Me.ImmediateExecution = immediateExecution
        End Sub

        ''' <summary>
        ''' Gives the byte array that ProxyClient writes to the proxy's mailslot.
        ''' </summary>
        Public Shared Widening Operator CType(m As Method) As Byte()
            Return FZ.Freeze(m).ToArray
        End Operator
    End Class

    <Serializable>
    Public Class [Return]
        Public ValueType As Type
        Public Code As HttpStatusCode
        Public OriginalMethodID As Guid
        Public SessionID As Guid
        Public Value As TypelessObject
        Public ValueCount As Integer

        Public Sub New(valueType As Type, code As HttpStatusCode, originalMethodID As Guid, sessionID As Guid, value As TypelessObject)
            Me.ValueType = valueType
            Me.Code = code
            Me.OriginalMethodID = originalMethodID
            Me.SessionID = sessionID
            Me.Value = value
            ' ValueCount is 0 for Nothing and the item count for a ComplexList. Any other value
            ' counts as 1, even a ComplexEnumerable holding many items. Example: a script writing
            ' three users gives a ComplexList of 3, so ValueCount is 3.
            ValueCount = If(value Is Nothing, 0, If(TypeOf value Is ComplexList, DirectCast(value, ComplexList).Items.Count, 1))
        End Sub

        Public Shared Widening Operator CType(r As [Return]) As Byte()
            Return FZ.Freeze(r).ToArray
        End Operator

        Public Overrides Function ToString() As String
            ' Shows the status as number and name, then the value's own text, e.g. "[503]
            ' ServiceUnavailable: " followed by the value.
            Return $"[{CInt(Code)}] {Code}: {Value}"
        End Function
    End Class

    <Serializable>
    Public Class ProxyException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        ''' <summary>
        ''' Serialization constructor, needed for the exception to be rebuilt from a serialized
        ''' stream; ProxyException adds no fields of its own.
        ''' </summary>
        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class

    <Serializable>
    Public Class PowerShellException
        Inherits Exception
        ''' <summary>
        ''' PowerShell error-record details carried beside the message. They are written and read by
        ''' name in GetObjectData and the serialization constructor, so the two sets of key names
        ''' must stay in step.
        ''' </summary>
        Public ReadOnly Activity, Category, Reason, TargetName, TargetType As String

        Public Sub New(message As String, activity As String, category As String, reason As String, targetName As String, targetType As String)
            MyBase.New(message)
            Me.Activity = activity : Me.Category = category : Me.Reason = reason : Me.TargetName = targetName : Me.TargetType = targetType
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
            ' Reads the same five keys that GetObjectData writes; a key absent from the stream
            ' makes GetString throw SerializationException.
            Activity = info.GetString("Activity") : Category = info.GetString("Category") : Reason = info.GetString("Reason")
            TargetName = info.GetString("TargetName") : TargetType = info.GetString("TargetType")
        End Sub

        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Activity", Activity) : info.AddValue("Category", Category) : info.AddValue("Reason", Reason)
            info.AddValue("TargetName", TargetName) : info.AddValue("TargetType", TargetType)
        End Sub
    End Class

    <Serializable>
    Public Class MultipleErrorsException
        Inherits Exception
        Public ReadOnly Exceptions As List(Of Exception)

        Public Sub New(message As String, exceptions As IEnumerable(Of Exception))
            MyBase.New(message)
            ' ToList gives the exception its own list, so a lazy sequence is evaluated once here;
            ' a Nothing argument throws.
            Me.Exceptions = exceptions.ToList
        End Sub

        Protected Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
            Exceptions = CType(info.GetValue("Exceptions", GetType(List(Of Exception))), List(Of Exception))
        End Sub

        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue("Exceptions", Exceptions)
        End Sub
    End Class

    ' One cmdlet argument: {name, value}, or {name} alone for a switch whose value is written in its name (e.g. "Confirm:$false").
    Public Class CmdletArg
        Public Name As String
        Public Value As Object

        Public Shared Widening Operator CType(a As Object()) As CmdletArg
            ' The first element is the name and the second, if any, the value; extra elements are
            ' ignored and an empty array throws. Example: {"Identity", "x"} becomes
            ' -Identity:$cmdletArg_… in the script, while {"Confirm:$false"} has a Nothing value
            ' and is written as -Confirm:$false.
            Return New CmdletArg With {.Name = CStr(a(0)), .Value = If(a.Length > 1, a(1), Nothing)}
        End Operator

        Public Shared Widening Operator CType(a As String()) As CmdletArg
            ' Widened to Object() first, through array covariance, so string pairs follow exactly
            ' the same rules as object pairs.
            Return CType(CType(a, Object()), CmdletArg)
        End Operator
    End Class

    Public Class CmdletScript
        Public ScriptText As String
        ''' <summary>
        ''' Variable name to value, filled by CmdLet.Append. Whoever runs ScriptText must set each
        ''' of these in the session first, because the text refers to them only as $names.
        ''' </summary>
        Public ReadOnly ScriptVars As New Dictionary(Of String, Object)
    End Class

    <Serializable>
    Public Class CmdLet
        Public ReadOnly Name As String
        Public ReadOnly Arguments As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(name As String, ParamArray args As CmdletArg())
            Me.Name = name
            For Each a In args
                ' Assigned by key rather than added, so a repeated name keeps its last value
                ' instead of throwing; case is ignored, so Identity and identity collide.
                Arguments(a.Name) = a.Value
            Next
        End Sub

        Public Property Argument(name As String) As Object
            Get
                ' Reading a name that was never added throws KeyNotFoundException; setting one
                ' adds it.
                Return Arguments(name)
            End Get
            Set(value As Object)
                Arguments(name) = value
            End Set
        End Property

        ' Values go into session variables that the script names; a Nothing value leaves a bare switch.
        Public Function ToScript() As CmdletScript
            Dim s As New CmdletScript
            s.ScriptText = Append(Me, s)
            Return s
        End Function

        ''' <summary>
        ''' Each non-Nothing value is moved out of the text into a new variable named cmdletArg_
        ''' plus a 32-hex-digit GUID, so no value ever needs quoting or escaping inside the script.
        ''' Example: a CmdLet Get-Mailbox with {"Identity", "a'b"} gives "Get-Mailbox
        ''' -Identity:$cmdletArg_&lt;guid&gt;", with ScriptVars holding a'b under that name.
        ''' </summary>
        Friend Shared Function Append(c As CmdLet, s As CmdletScript) As String
            Dim sb As New Text.StringBuilder(c.Name)
            For Each a In c.Arguments
                If a.Value Is Nothing Then
                    sb.Append(" -").Append(a.Key)
                Else
                    Dim v = "cmdletArg_" & Guid.NewGuid.ToString("N")
                    s.ScriptVars(v) = a.Value
                    sb.Append(" -").Append(a.Key).Append(":$").Append(v)
                End If
            Next
            Return sb.ToString
        End Function
    End Class

    <Serializable>
    Public Class CmdLets
        Inherits List(Of CmdLet)
        ''' <summary>
        ''' True joins the commands with " | " so each feeds the next; False runs them one after
        ''' another with "; ".
        ''' </summary>
        Public PipeCommands As Boolean

        Public Function ToScript() As CmdletScript
            Dim s As New CmdletScript
            ' All commands write into one CmdletScript and share a single ScriptVars. The GUID
            ' names keep two commands with the same argument name from clashing, and an empty list
            ' gives empty text.
            s.ScriptText = String.Join(If(PipeCommands, " | ", "; "), Me.Select(Function(c) CmdLet.Append(c, s)))
            Return s
        End Function
    End Class
End Namespace
