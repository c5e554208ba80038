' Wraps a PowerShell proxy client so that Exchange Online and Microsoft Graph user and licence
' operations can be called as ordinary methods. The constructor opens the proxy. Each operation
' first calls DoConnections, which opens the enabled sessions and records their session IDs in two
' fields. The operation then builds a script or CmdLet, runs it in the matching session and passes
' the result to CheckReturnForErrors, which turns a non-OK result into a thrown exception. For
' CmdLet scripts, the script variables are set in the session before the call and removed after
' it.
Imports System.Net
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Ellerix.Proxies.Powershell
Imports Ellerix.Proxies
Imports ExtensionsAndUtils


Partial Public Class PowershellProxyInstance
    Implements ImsOnLineProxy


    ''' <summary>
    ''' Derives a deterministic password from an organisation GUID: a fixed literal prefix followed
    ''' by eight characters built from the GUID's first eight bytes. The optional registry flag then
    ''' swaps selected punctuation for letters or digits. The same GUID and flag always give the
    ''' same string.
    ''' </summary>
    Public Shared ReadOnly Property Office365CalculatedPassword(ByVal ExchangeOrgGUID As Guid) As String
        Get
            Dim t As String = String.Empty
            ' Each byte below 33 gets 33 added, each byte above 127 is halved, and the rest stay
            ' as they are, so every mapped byte lands in 33–127. For example, 10 becomes 43 ('+')
            ' and 200 becomes 100 ('d'). Only the first eight mapped bytes are decoded. The
            ' Replace calls then swap DEL and the characters PowerShell uses for quoting and
            ' escaping (single quote, double quote, backtick) for harmless ones.
            t = "W8pc^M$j" & Encoding.Default.GetString(ExchangeOrgGUID.ToByteArray.Select(Function(__) CByte(If(__ < 33, __ + 33, If(__ > 127, __ \ 2, __)))).ToArray, 0, 8).Replace(ChrW(0), "!").Replace(ChrW(127), "?").Replace("'", "&").Replace("""", "#").Replace("`", "T")

            ' A missing key gives Nothing, so the base string is returned unchanged. A missing
            ' value defaults to False; a stored nonzero DWORD turns the alternate form on.
            Using reg As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control")
                If reg IsNot Nothing AndAlso CBool(reg.GetValue("UseAlternateO365CalculatedPassword", False)) Then
                    Dim sb As New StringBuilder(t)
                    ' Each replacement is made in place, so the builder keeps the same length as t
                    ' and indexing it by t's positions stays valid.
                    For b As Integer = t.Length - 1 To 0 Step -1
                        Select Case sb(b)
                            Case "%"c, "/"c, "<"c, ">"c, "["c, "\"c, "]"c, "{"c, "}"c
                                ' The character code mod 62 picks one of 62 letters and digits:
                                ' 0–25 give 'A'–'Z', 26–35 give '0'–'9' and 36–61 give 'a'–'z'.
                                ' For example, '%' (37) gives 'b', '>' (62 → 0) gives 'A', '[' (91
                                ' → 29) gives '3' and '}' (125 → 1) gives 'B'.
                                Dim f As Integer = Asc(sb(b)) Mod 62
                                If f < 26 Then
                                    sb(b) = Chr(65 + f)
                                ElseIf f >= 36 Then
                                    sb(b) = Chr(97 + f - 36)
                                Else
                                    sb(b) = Chr(48 + f - 26)
                                End If
                        End Select
                    Next
                    t = sb.ToString
                End If
            End Using

            Return t
        End Get
    End Property

    ''' <summary>
    ''' Raised when the underlying proxy client reports that it exited; it is relayed by
    ''' _proxy_ProxyExited.
    ''' </summary>
    Public Event ProxyExited()

    ''' <summary>
    ''' Declared WithEvents so that the ProxyExited handler at the end of the class is wired to this
    ''' client.
    ''' </summary>
    Private WithEvents _proxy As Proxies.Powershell.ProxyClient
    ''' <summary>
    ''' Stays Guid.Empty until an Exchange connection succeeds. After that it is overwritten by
    ''' every successful connect, so each operation runs against the session opened by its own
    ''' DoConnections call.
    ''' </summary>
    Private _exchSessionID As Guid
    ''' <summary>
    ''' Same lifecycle as _exchSessionID, but for the Graph/MSOnline session used by the Mg*
    ''' scripts.
    ''' </summary>
    Private _msolSessionID As Guid

    ''' <summary>
    ''' These two flags decide which sessions DoConnections opens. At least one must stay True, or
    ''' every operation throws InvalidOperationException.
    ''' </summary>
    Public DoConnectMSOL As Boolean = True
    Public DoConnectExch As Boolean = True

    ''' <summary>
    ''' The one list of user properties sent as the -Property argument of Get-MgUser. The same list,
    ''' split on commas, is passed with the call, so the two always name the same fields.
    ''' </summary>
    Dim mgUserProps As String = "displayName,proxyAddresses,otherMails,accountEnabled,userPrincipalName,id,country,city,department,surname,onPremisesImmutableId,businessphone,mobilephone,passwordpolicies,preferredlanguage,postalcode,streetAddress,state,usageLocation,jobTitle,createdDateTime,givenName,assignedLicenses,OnPremisesLastSyncDateTime,onPremisesSyncEnabled,LastPasswordChangeDateTime,officeLocation,DeletedDateTime"

    Public Sub New()
        MyBase.New()

        ' The connection is made eagerly, so a constructed instance always has a live proxy link
        ' or the constructor has thrown.
        _proxy = New Proxies.Powershell.ProxyClient(True)
        Dim connect As Proxies.Powershell.Return = _proxy.ConnectToProxy()
        ' Only 202 Accepted counts as success here, unlike the session calls, which expect 200 OK.
        ' The message shows both the number and the name, for example "[500]InternalServerError".
        If connect.Code <> HttpStatusCode.Accepted Then
            Throw New WebException($"Unable to connect to the Powershell Proxy.  Returned status code is: [{connect.Code:d}]{connect.Code.ToString()}.")
        End If
    End Sub
    Public ReadOnly Property ProxyClient As Proxies.Powershell.ProxyClient
        Get
            Return _proxy
        End Get
    End Property
    Public ReadOnly Property ExchSessionID As Guid
        Get
            Return _exchSessionID
        End Get
    End Property
    Public ReadOnly Property MsolSessionID As Guid
        Get
            Return _msolSessionID
        End Get
    End Property

    ''' <summary>
    ''' Opens an Exchange Online session, stores its ID for later calls and returns the raw result.
    ''' Any non-OK result throws WebException with status ConnectFailure instead of returning.
    ''' </summary>
    Public Function ConnectO365Powershell(username As String, password As String) As [Return]
        Dim endpoint = "outlook.office365.com"
        ' An empty or missing EllerixO365Endpoint environment variable keeps the default endpoint.
        If Not String.IsNullOrEmpty(Environ("EllerixO365Endpoint")) Then
            endpoint = Environ("EllerixO365Endpoint")
        End If
        ' The call itself may still throw; only a returned non-OK result is converted below.
        Dim ret = _proxy.ConnectToOffice365ExchangePowershell(username, password, endpoint)
        If ret.Code = HttpStatusCode.OK Then
            _exchSessionID = ret.SessionID
            Return ret
        Else
            ' When the result carries an exception, its full text goes into the message; otherwise
            ' only the status code name is reported.
            If ret.ValueType Is GetType(Exception) Then
                Throw New System.Net.WebException($"Unable to connect to Office365 Exchange powershell. Exception is: {DirectCast(ret.Value.Value, Exception).ToString()}", WebExceptionStatus.ConnectFailure)
            Else
                Throw New System.Net.WebException($"Unable to connect to Office365 Exchange powershell. Exception is: {ret.Code.ToString()}", WebExceptionStatus.ConnectFailure)
            End If
        End If
    End Function

    ''' <summary>
    ''' The Graph/MSOnline counterpart of ConnectO365Powershell. Success records _msolSessionID; any
    ''' non-OK result throws WebException with ConnectFailure.
    ''' </summary>
    Public Function ConnectMSOLPowershell(username As String, password As String) As [Return]
        Dim ret = _proxy.ConnectToMSOLPowershell(username, password)
        If ret.Code = HttpStatusCode.OK Then
            _msolSessionID = ret.SessionID
            Return ret
        Else
            If ret.ValueType Is GetType(Exception) Then
                Throw New System.Net.WebException($"Unable to connect to Office365 MSOL powershell. Exception is: {DirectCast(ret.Value.Value, Exception).ToString()}", WebExceptionStatus.ConnectFailure)
            Else
                Throw New System.Net.WebException($"Unable to connect to Office365 MSOL powershell. Exception is: {ret.Code.ToString()}", WebExceptionStatus.ConnectFailure)
            End If
        End If

    End Function

    ''' <summary>
    ''' Opens each session whose flag is set. The Graph/MSOnline session is opened first, then
    ''' Exchange, and each session ID field is refreshed. Returns True only when both connected, so
    ''' with one flag off it returns False even on success; every caller here discards the value and
    ''' relies on the exceptions instead.
    ''' </summary>
    Private Function DoConnections(username As String, password As String) As Boolean
        If Not DoConnectExch AndAlso Not DoConnectMSOL Then
            Throw New InvalidOperationException("Both fields 'DoConnectExch' and 'DoConnectMSOL' are false.")
        End If
        Dim hasConnection As Boolean
        Dim EXOConnected As Boolean
        Dim MSOLConnected As Boolean
        Dim ret As [Return]
        If DoConnectMSOL Then
            ' The loop repeats the connect until the call returns without throwing, showing a
            ' modal error box for each attempt that throws. A returned non-OK result is not
            ' retried; it is handled after the loop.
            Do
                Try
                    ret = _proxy.ConnectToMSOLPowershell(username, password)
                Catch ex As Exception
                    MessageBox.Show(Me, $"An error occurred when trying to connect to O365 MSOnline powershell. {vbNewLine}[{ex.GetType().FullName}]{ex.ToString()}{vbNewLine}{vbNewLine}Press OK to try again...", "EXOv3 Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue Do
                End Try
                Exit Do
            Loop
            ' A returned failure ends the whole operation with a WebException before the Exchange
            ' connection is tried.
            If ret.Code = HttpStatusCode.OK Then
                MSOLConnected = True
                _msolSessionID = ret.SessionID
            Else
                If ret.ValueType Is GetType(Exception) Then
                    Throw New System.Net.WebException($"Unable to connect to Office365 MSOL powershell. Exception is: {DirectCast(ret.Value.Value, Exception).ToString()}", WebExceptionStatus.ConnectFailure)
                Else
                    Throw New System.Net.WebException($"Unable to connect to Office365 MSOL powershell. Exception is: {ret.Code.ToString()}", WebExceptionStatus.ConnectFailure)
                End If
            End If
        End If
        If DoConnectExch Then
            ' Endpoint selection matches ConnectO365Powershell: the environment variable wins when
            ' it is non-empty.
            Dim endpoint = "outlook.office365.com"
            If Not String.IsNullOrEmpty(Environ("EllerixO365Endpoint")) Then
                endpoint = Environ("EllerixO365Endpoint")
            End If

            ' Same retry-until-no-throw loop as for the MSOnline connection.
            Do
                Try
                    ret = _proxy.ConnectToOffice365ExchangePowershell(username, password, endpoint)
                Catch ex As Exception
                    MessageBox.Show(Me, $"An error occurred when trying to connect to O365 Exchange Online powershell. {vbNewLine}[{ex.GetType().FullName}]{ex.ToString()}{vbNewLine}{vbNewLine}Press OK to try again...", "EXOv3 Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Continue Do
                End Try
                Exit Do
            Loop
            If ret.Code = HttpStatusCode.OK Then
                EXOConnected = True
                _exchSessionID = ret.SessionID
            Else
                If ret.ValueType Is GetType(Exception) Then
                    Throw New System.Net.WebException($"Unable to connect to Office365 Exchange powershell. Exception is: {DirectCast(ret.Value.Value, Exception).ToString()}", WebExceptionStatus.ConnectFailure)
                Else
                    Throw New System.Net.WebException($"Unable to connect to Office365 Exchange powershell. Exception is: {ret.Code.ToString()}", WebExceptionStatus.ConnectFailure)
                End If
            End If
        End If
        ' Both flags must be set and both connections must succeed for a True result.
        If EXOConnected AndAlso MSOLConnected Then
            hasConnection = True
        End If

        Return hasConnection
    End Function
    ''' <summary>
    ''' Converts a non-OK result from a script call into an exception; an OK result passes silently.
    ''' The order of the checks matters. A value whose runtime type is TypelessException is
    ''' unwrapped first. Then PowerShellException and plain Exception values are rethrown as they
    ''' are. A MultipleErrorsException is flattened into one ProxyException. Any other value type
    ''' falls through to a generic ProxyException that carries the script text.
    ''' </summary>
    Public Shared Sub CheckReturnForErrors(ret As [Return], script As String)
        If ret.Code <> HttpStatusCode.OK Then
            If TypeOf ret.Value Is TypelessException Then
                Throw ret.Value.ToTyplessException().Exception
            ElseIf ret.ValueType Is GetType(PowerShellException) Then
                Throw DirectCast(ret.Value.Value, Exception)
            ElseIf ret.ValueType Is GetType(MultipleErrorsException) Then
                ' Header message first, then one line per inner error. A header "M" with inner
                ' messages "a" and "b" gives "M", "a", "b" on separate lines.
                Dim sb = New StringBuilder()
                Dim tEx = DirectCast(DirectCast(ret.Value, CoreType).Value, MultipleErrorsException)
                sb.AppendLine(tEx.Message)
                For Each ex In tEx.Exceptions
                    sb.AppendLine(ex.Message)
                Next
                Throw New ProxyException(sb.ToString)
            ElseIf ret.ValueType Is GetType(Exception) Then
                Throw DirectCast(ret.Value.Value, Exception)
            End If
            Throw New ProxyException($"Failed to call script: [{ret.Code:d}] {ret.Code.ToString}{vbNewLine}Script was: {script}")
        End If
    End Sub
    ''' <summary>
    ''' The overload used after CmdLet calls. It only looks inside the value when ValueType is
    ''' Exception. Any other non-OK value, including a PowerShellException value type, ends in the
    ''' generic ProxyException naming the cmdlet.
    ''' </summary>
    Public Shared Sub CheckReturnForErrors(ret As [Return], cmdlet As CmdLet)
        If ret.Code <> HttpStatusCode.OK Then
            If ret.ValueType Is GetType(Exception) Then
                If TypeOf ret.Value Is TypelessException Then
                    Throw ret.Value.ToTyplessException().Exception
                ElseIf TypeOf ret.Value.Value Is Exception Then
                    Throw DirectCast(ret.Value.Value, Exception)
                Else
                    Throw New ProxyException($"Failed to call cmdlet '{cmdlet.Name}': [{ret.Code:d}] {ret.Code.ToString}.  {ret.Value.ToString()}")
                End If
            End If
            Throw New ProxyException($"Failed to call cmdlet '{cmdlet.Name}': [{ret.Code:d}] {ret.Code.ToString}")
        End If
    End Sub
    ''' <summary>
    ''' Grants FullAccess with inheritance All to the trustee on the mailbox. The connection is made
    ''' before the arguments are checked. A Nothing ObjectId or TrusteeID equals String.Empty in
    ''' Visual Basic comparison, so it is rejected too.
    ''' </summary>
    Public Sub AddFullAccessMailboxPermission(Username As String, Password As String, ObjectId As String, TrusteeID As String) Implements ImsOnLineProxy.AddFullAccessMailboxPermission
        DoConnections(Username, Password)
        If ObjectId = String.Empty Then
            Throw New Exception("You must pass a valid 'Identity' property to this method.")
        End If
        If TrusteeID = String.Empty Then
            Throw New Exception("You must pass a valid 'TrusteeID' property to this method.")
        End If
        Dim cmdlet As New Proxies.Powershell.CmdLet("Add-MailboxPermission",
                                                    CType(New String() {"Identity", ObjectId}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"User", TrusteeID}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"AccessRights", "FullAccess"}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"InheritanceType", "All"}, Proxies.Powershell.CmdletArg))
        ' ToScript returns the script text plus the variables the text refers to. Those variables
        ' must exist in the session before the script runs.
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        ' The variables are removed straight after the call and before the error check, so a
        ' non-OK result still leaves the session clean.
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub

    ''' <summary>
    ''' Adds a permission whose access rights are passed as an integer mask and whose inheritance
    ''' type is passed as an integer, and suppresses the confirmation prompt. Empty or Nothing IDs
    ''' are rejected with ProxyException after the connection is made.
    ''' </summary>
    Public Sub AddMailboxPermission(Username As String, Password As String, objectID As String, trusteeID As String, permissionsAsMask As Integer, denySwitch As Boolean, inheritanceType As Integer) Implements ImsOnLineProxy.AddMailboxPermission
        DoConnections(Username, Password)
        If objectID = String.Empty Then
            Throw New ProxyException("You must pass a valid 'Identity' property to this method.")
        End If
        If trusteeID = String.Empty Then
            Throw New ProxyException("You must pass a valid 'TrusteeID' property to this method.")
        End If
        Dim cmdlet As New Proxies.Powershell.CmdLet("Add-MailboxPermission",
                                                    CType(New String() {"Identity", objectID}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"User", trusteeID}, Proxies.Powershell.CmdletArg),
                                                    CType(New Object() {"AccessRights", permissionsAsMask}, Proxies.Powershell.CmdletArg),
                                                    CType(New Object() {"InheritanceType", inheritanceType}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"Confirm:$false"}, Proxies.Powershell.CmdletArg))
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub

    ''' <summary>
    ''' Grants SendAs on the recipient to the trustee through Add-RecipientPermission, without
    ''' confirmation. It follows the same set-variables, call, remove-variables sequence as the
    ''' other CmdLet operations.
    ''' </summary>
    Public Sub AddSendAsPermission(Username As String, Password As String, objectID As String, user As String) Implements ImsOnLineProxy.AddSendAsPermission
        DoConnections(Username, Password)
        If objectID = String.Empty Then
            Throw New ProxyException("You must pass a valid 'Identity' property to this method.")
        End If
        If user = String.Empty Then
            Throw New ProxyException("You must pass a valid 'User' property to this method.")
        End If
        Dim cmdlet As New Proxies.Powershell.CmdLet("Add-RecipientPermission",
                                                    CType(New String() {"Identity", objectID}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"Trustee", user}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"AccessRights", "SendAs"}, Proxies.Powershell.CmdletArg),
                                                    CType(New String() {"Confirm:$false"}, Proxies.Powershell.CmdletArg))
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub
    ''' <summary>
    ''' Adds each member to the group by piping a session variable through
    ''' add-DistributionGroupMember. Errors that mention "AlreadyExists" are ignored, so members
    ''' already in the group do not fail the call, and rerunning with the same list succeeds.
    ''' </summary>
    Public Sub AppendDistributionGroupMembership(Username As String, Password As String, ObjectId As String, Members As List(Of String)) Implements ImsOnLineProxy.AppendDistributionGroupMembership
        DoConnections(Username, Password)
        ' Using the clock ticks in the name keeps calls made at different moments from reusing the
        ' same session variable name.
        Dim collName = $"newMembers_{DateTime.Now.Ticks}"
        _proxy.SetVariable(_exchSessionID, collName, Members)
        Dim script = "$" & collName & " | foreach {add-DistributionGroupMember -BypassSecurityGroupManagerCheck -Identity '" & If(ObjectId, String.Empty).EscapePSSingleQuotes() & "' -Member $_}"
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script, True)
        If ret.Code <> HttpStatusCode.OK Then
            If ret.ValueType Is GetType(PowerShellException) Then
                ' The error is swallowed only when neither its Reason nor its Message mentions
                ' "AlreadyExists"; otherwise it is rethrown as it stands.
                If Not DirectCast(DirectCast(ret.Value, CoreType).Value, PowerShellException).Reason.Contains("AlreadyExists") AndAlso
                    Not DirectCast(DirectCast(ret.Value, CoreType).Value, Exception).Message.Contains("AlreadyExists") Then
                    Throw DirectCast(ret.Value.Value, Exception)
                End If
            ElseIf ret.ValueType Is GetType(MultipleErrorsException) Then
                Dim sb = New StringBuilder()
                Dim tEx = DirectCast(DirectCast(ret.Value, CoreType).Value, MultipleErrorsException)
                For Each ex In tEx.Exceptions
                    ' An inner error is kept only when it is not a PowerShellException whose
                    ' Reason has "AlreadyExists" and its message lacks it too. With three inner
                    ' errors, two of them duplicates, only one line is kept and the call still
                    ' throws.
                    If Not TypeOf ex Is PowerShellException OrElse Not DirectCast(ex, PowerShellException).Reason.Contains("AlreadyExists") Then
                        If Not ex.Message.Contains("AlreadyExists") Then
                            sb.AppendLine(ex.Message)
                        End If
                    End If
                Next
                ' When every inner error was a duplicate, nothing is thrown and the method goes on
                ' to remove the variable.
                If sb.Length <> 0 Then
                    sb.Insert(0, tEx.Message & vbNewLine)
                    Throw New ProxyException(sb.ToString)
                End If
            ElseIf ret.ValueType Is GetType(Exception) Then
                If DirectCast(ret.Value.ToCoreType.Value, Exception).Message.Contains("AlreadyExists") Then
                    ' Jumping to the label skips the throw but still removes the session variable.
                    GoTo CleanUp
                End If
                Throw DirectCast(ret.Value.Value, Exception)
            Else
                Throw New ProxyException($"Failed to call script: [{ret.Code:d}] {ret.Code.ToString}{vbNewLine}Script was: {script}")
            End If
        End If
' Reached on success and on every ignored duplicate error, so the members variable is removed from
' the session in those cases.
CleanUp:
        _proxy.RemoveVariable(_exchSessionID, collName)
    End Sub
    ''' <summary>
    ''' Ends the proxy link; the instance's sessions cannot be used after this.
    ''' </summary>
    Public Sub CloseDownProxy() Implements ImsOnLineProxy.CloseDownProxy
        _proxy.DisconnectFromProxy()
    End Sub

    ''' <summary>
    ''' Sets the user's usage location and gives the user an Exchange-capable licence through Graph
    ''' cmdlets. All three values must be non-empty. The script runs in the MSOnline session.
    ''' </summary>
    Public Sub EnableMsOlMailbox(UserName As String, Password As String, UPN As String, License As String, UsageLocation As String) Implements ImsOnLineProxy.EnableMsOlMailbox
        DoConnections(UserName, Password)
        If UPN = String.Empty Then
            Throw New Exception("You must provide a valid UPN value in order to call this method.")
        End If
        If License = String.Empty Then
            Throw New Exception("You must provide a valid MsOnline license in order to call this method.")
        End If
        If UsageLocation = String.Empty Then
            Throw New Exception("You must provide a usage Location in order to call this method.")
        End If

        ' In this interpolated string, doubled braces produce single PowerShell braces. The script
        ' assigns the requested SKU when the user has no licences, or when none of the user's
        ' plans is an Exchange plan (archive, analytics and foundation plans are not counted).
        ' When exactly one Exchange plan exists, it re-adds every current SKU, keeping disabled
        ' plans disabled but enabling the Exchange plans of the SKU that holds it. More than one
        ' Exchange plan throws. The count is per service plan, so one SKU with two Exchange plans
        ' also throws.
        Dim script = $"
$user = get-MgUser -userID '{UPN.EscapePSSingleQuotes()}'
if($user){{ update-MgUser -UserID $user.UserPrincipalName -UsageLocation '{UsageLocation.EscapePSSingleQuotes()}' }}
$EmsSku = Get-MgSubscribedSku -All | Where{{$_.SkuPartNumber -eq '{License.EscapePSSingleQuotes()}'}}
if (!(get-mguserlicensedetail -userId $user.UserPrincipalName)){{
   set-MgUserLicense -userId $user.UserPrincipalName -AddLicenses @{{Skuid = $emsSku.SkuId}} -RemoveLicenses @()
}}else{{
   $lc = 0
   $lic
   $lics = get-mguserlicensedetail -userId $user.UserPrincipalName
   foreach ($i in $lics){{
     foreach ($s in $i.serviceplans) {{
         if($s.serviceplanname -like 'exchange*archive*'){{continue}}
         if($s.serviceplanname -like 'exchange*analytics*'){{continue}}
         if($s.serviceplanname -like 'exchange*foundation*'){{continue}}
         if($s.serviceplanname -like 'exchange*'){{$lc+=1; $lic = $i}} 
     }}
   }}
   if ($lc -eq 1) {{
       $newLics = @()
       foreach($i in $lics){{
            if($i.SkuID -eq $lic.SkuID){{
                $newLic = @{{SkuID = $i.SkuID; DisabledPlans = $i.servicePlans | where{{$_.ProvisioningStatus -eq 'Disabled' -and $_.ServicePlanName -notmatch '^exchange(?:.(?!archive|foundation|analytics))+$'}} | select -ExpandProperty ServicePlanId }}
            }}
            else{{
                $newlic = @{{SkuID = $i.SkuID; DisabledPlans = $i.servicePlans | where{{$_.ProvisioningStatus -eq 'Disabled' }} | select -ExpandProperty ServicePlanId }}
            }}
            if(!$newLic.DisabledPlans){{ $newLic.Remove('DisabledPlans')}}
            $newLics += $newLic
       }}
       Set-MgUserLicense -UserID $user.UserPrincipalName -AddLicenses $newLics -RemoveLicenses @()
   }}elseif($lc -eq 0) {{
       set-MgUserLicense -userId $user.UserPrincipalName -AddLicenses @{{Skuid = $emsSku.SkuId}} -RemoveLicenses @()
   }}else{{
     throw 'User has multiple licenses assigned that support Exchange.  Unable to determine how to assign licenses'
    }}
}}
"

        ' The script is passed to CheckReturnForErrors so that a generic failure message includes
        ' its full text.
        CheckReturnForErrors(_proxy.CallMSOLPowershellScript(_msolSessionID, script, False), script)
    End Sub

    ''' <summary>
    ''' Finds users whose display name starts with SearchString. Returns the single match, Nothing
    ''' when there is none, and throws InvalidCastException when there is more than one.
    ''' </summary>
    Public Function FindMsolUser(UserName As String, Password As String, SearchString As String) As MsolUser Implements ImsOnLineProxy.FindMsolUser
        DoConnections(UserName, Password)
        If SearchString = String.Empty Then
            Throw New Exception("You must provide a valid SearchString value in order to call this method.")
        End If
        ' Quotes are doubled once for the OData string literal inside the filter, and then escaped
        ' again for the PowerShell single-quoted string that wraps the whole filter.
        Dim script = $" get-mguser -filter 'startswith(displayname, ''{SearchString.Replace("'", "''").EscapePSSingleQuotes()}'')' -ConsistencyLevel eventual -CountVariable $count -property {mgUserProps}"
        Dim ret = _proxy.CallMSOLPowershellScript(_msolSessionID, script, mgUserProps.Split(","c))
        CheckReturnForErrors(ret, script)
        ' A single result may come back either as one complex object or as a one-item collection;
        ' both shapes are unwrapped here.
        If ret.ValueCount = 1 Then
            If TypeOf ret.Value Is ComplexType Then
                Return CType(DirectCast(ret.Value, ComplexType), MsolUser)
            ElseIf TypeOf ret.Value Is ComplexEnumerable Then
                Dim item = DirectCast(ret.Value, ComplexCollection).Items(0)
                If TypeOf item Is ComplexType Then
                    Return CType(DirectCast(item, ComplexType), MsolUser)
                End If
            End If
        ElseIf ret.ValueCount > 1 Then
            Throw New InvalidCastException("The SearchString returned more than one result.  This method expects only a single result to be returned.")
        End If
        Return Nothing
    End Function

    Public Function GetDateTime() As Date Implements ImsOnLineProxy.GetDateTime

    End Function

    ''' <summary>
    ''' Returns the organisation configuration read through get-OrganizationConfig, converted to
    ''' Office365OrgInfo.
    ''' </summary>
    Public Function GetExchangeOrgDetails(UserName As String, Password As String) As Office365OrgInfo Implements ImsOnLineProxy.GetExchangeOrgDetails
        DoConnections(UserName, Password)
        Dim script = "get-OrganizationConfig"
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script, True)
        CheckReturnForErrors(ret, script)
        Return CType(ret.Value, Office365OrgInfo)
    End Function

    ''' <summary>
    ''' Runs get-Mailbox with each dictionary entry as a named argument, so the caller chooses the
    ''' identity or filter. The raw result value is returned.
    ''' </summary>
    Public Function GetMailbox(UserName As String, Password As String, Parameters As Dictionary(Of String, String)) As Office365Mailbox Implements ImsOnLineProxy.GetMailbox
        DoConnections(UserName, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("get-Mailbox")
        For Each q In Parameters
            cmdlet.Arguments.Add(q.Key, q.Value)
        Next
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
        Return ret.Value
    End Function

    ''' <summary>
    ''' Reads one user with the standard property list and attaches the tenant's subscribed SKUs as
    ''' an AccountSkus note property.
    ''' </summary>
    Public Function GetMsolUser(UserName As String, Password As String, UPN As String) As MsolUser Implements ImsOnLineProxy.GetMsolUser
        DoConnections(UserName, Password)
        Dim script As String

        ' $licenseSkus is fetched only when it is not already set in the session, so later calls
        ' in the same session reuse the first SKU list.
        script = $"if(!$licenseSkus){{$licenseSkus=Get-MgSubscribedSku}};$user= get-MgUser -UserID '{UPN.EscapePSSingleQuotes()}' -Property {mgUserProps}; $user | add-Member -type NoteProperty -Name 'AccountSkus' -Value ($licenseSkus); $user"

        Dim ret = _proxy.CallMSOLPowershellScript(_msolSessionID, script, mgUserProps.Split(","c))
        CheckReturnForErrors(ret, script)
        Return CType(ret.Value, MsolUser)
    End Function

    Public Function GetPID() As Integer Implements ImsOnLineProxy.GetPID

    End Function

    ''' <summary>
    ''' Creates a distribution or security group, ignoring the naming policy. DisplayName and Alias
    ''' are added only when non-empty. Any GroupType other than Distribution or Security adds no
    ''' -Type argument.
    ''' </summary>
    Public Function NewDistributionGroup(Username As String, Password As String, Name As String, GroupAlias As String, DisplayName As String, GroupType As NewGroupType) As Office365ExchangeGroup Implements ImsOnLineProxy.NewDistributionGroup
        DoConnections(Username, Password)
        Dim sb As New StringBuilder()
        sb.Append("new-DistributionGroup -Name '").Append(If(Name, String.Empty).EscapePSSingleQuotes()).Append("' -IgnoreNamingPolicy")
        If Not String.IsNullOrEmpty(DisplayName) Then
            ' Straight and curly single quotes are all doubled because PowerShell treats curly
            ' quotes as quote characters too. For example, O’Brien becomes 'O’’Brien'.
            sb.Append(" -DisplayName '" & DisplayName.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'")
        End If
        If Not String.IsNullOrEmpty(GroupAlias) Then
            sb.Append(" -Alias '" & GroupAlias.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "'")
        End If
        If GroupType = NewGroupType.Distribution Then
            sb.Append(" -Type Distribution")
        ElseIf GroupType = NewGroupType.Security Then
            sb.Append(" -Type Security")
        End If
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, sb.ToString, True)
        CheckReturnForErrors(ret, sb.ToString)
        Return CType(ret.Value, Office365ExchangeGroup)
    End Function
    ''' <summary>
    ''' Creates a mail user. The password is turned into a SecureString inside the Exchange session
    ''' first, and the returned object is passed as the Password argument. Parameters entries with
    ''' Nothing values are skipped.
    ''' </summary>
    Public Function NewMailUser(UserName As String, Password As String, DisplayName As String, Name As String, UserAlias As String, ExternalEmailAddress As String,
                                UPN As String, MailUserPassword As String, Optional RemotePowerShellEnabled As Boolean = True, Optional Parameters As Dictionary(Of String, Object) = Nothing) As Office365MailUser Implements ImsOnLineProxy.NewMailUser
        DoConnections(UserName, Password)
        ' A Nothing password becomes an empty string before quoting, using the same quote doubling
        ' as NewDistributionGroup.
        Dim securePassword = _proxy.CallExchangePowershellScript(_exchSessionID, $"ConvertTo-SecureString '{If(MailUserPassword, String.Empty).Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’")}' -AsPlainText -Force", True)
        CheckReturnForErrors(securePassword, "ConvertTo-SecureString")
        Dim cmdlet As New Proxies.Powershell.CmdLet("new-MailUser")
        If Not Parameters Is Nothing Then
            For Each pair In Parameters
                If Not pair.Value Is Nothing Then
                    cmdlet.Arguments.Add(pair.Key, pair.Value)
                End If
            Next
        End If
        ' These named arguments are assigned after the caller's Parameters entries.
        cmdlet.Argument($"MicrosoftOnlineServicesID") = UPN
        cmdlet.Argument("Name") = Name
        cmdlet.Argument("DisplayName") = DisplayName
        cmdlet.Argument("Alias") = UserAlias
        cmdlet.Argument("ExternalEmailAddress") = ExternalEmailAddress
        cmdlet.Argument("RemotePowershellEnabled") = RemotePowerShellEnabled
        cmdlet.Argument("Password") = securePassword.Value.Value

        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
        Return ret.Value
    End Function
    ''' <summary>
    ''' Permanently deletes an item from the directory's deleted items by object ID; Nothing becomes
    ''' an empty ID.
    ''' </summary>
    Public Sub PurgeDeletedMSOLUser(Username As String, Password As String, ObjectIDToRemove As String) Implements ImsOnLineProxy.PurgeDeletedMSOLUser
        DoConnections(Username, Password)
        Dim script = "Remove-MgDirectoryDeletedItem -DirectoryObjectID '" & If(ObjectIDToRemove, String.Empty).EscapePSSingleQuotes() & "'"
        CheckReturnForErrors(_proxy.CallMSOLPowershellScript(_msolSessionID, script, True), script)
    End Sub

    ''' <summary>
    ''' Removes a mail user without a confirmation prompt, quoting Identity with the straight and
    ''' curly quote doubling used elsewhere.
    ''' </summary>
    Public Sub RemoveMailUser(Username As String, Password As String, Identity As String) Implements ImsOnLineProxy.RemoveMailUser
        DoConnections(Username, Password)
        Dim script = "remove-MailUser '" & Identity.Replace("'", "''").Replace("‘", "‘‘").Replace("’", "’’") & "' -Confirm:$False"
        CheckReturnForErrors(_proxy.CallExchangePowershellScript(_exchSessionID, script, True), script)
    End Sub
    ''' <summary>
    ''' Deletes the user through Graph in the MSOnline session; a Nothing ID becomes an empty
    ''' string.
    ''' </summary>
    Public Sub RemoveMsolUser(UserName As String, Password As String, ObjectIDToRemove As String) Implements ImsOnLineProxy.RemoveMsolUser
        DoConnections(UserName, Password)
        Dim script = "remove-MgUser -UserID '" & If(ObjectIDToRemove, String.Empty).EscapePSSingleQuotes() & "'"
        CheckReturnForErrors(_proxy.CallMSOLPowershellScript(_msolSessionID, script, True), script)
    End Sub
    ''' <summary>
    ''' Replaces the group's whole member list with Members in one update-DistributionGroupMember
    ''' call. The switch-style arguments are given as names with Nothing values.
    ''' </summary>
    Public Sub ReplaceDistributionGroupMembership(Username As String, Password As String, ObjectId As String, Members As List(Of String)) Implements ImsOnLineProxy.ReplaceDistributionGroupMembership
        DoConnections(Username, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("update-DistributionGroupMember")
        cmdlet.Argument("Identity") = ObjectId
        cmdlet.Argument("Confirm:$false") = Nothing
        cmdlet.Argument("BypassSecurityGroupManagerCheck:$true") = Nothing
        cmdlet.Argument("Members") = Members.ToArray
        Dim script = cmdlet.ToScript
        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub
    ''' <summary>
    ''' Sets CAS mailbox settings from the dictionary. Unlike the other setters, entries with
    ''' Nothing values are passed on too. Identity is assigned after the caller's entries.
    ''' </summary>
    Public Sub SetCASMailbox(UserName As String, Password As String, ObjectId As String, Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetCASMailbox
        DoConnections(UserName, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("set-CASMailbox")

        For Each q In Parameters
            cmdlet.Argument(q.Key) = q.Value
        Next
        cmdlet.Argument("Identity") = ObjectId
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub
    ''' <summary>
    ''' Applies the non-Nothing dictionary entries to the group, with Identity assigned after them.
    ''' </summary>
    Public Sub SetDistributionGroup(Username As String, Password As String, objectID As String, Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetDistributionGroup
        DoConnections(Username, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("set-DistributionGroup")
        For Each q In Parameters
            If Not q.Value Is Nothing Then
                cmdlet.Argument(q.Key) = q.Value
            End If
        Next
        cmdlet.Argument("Identity") = objectID
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub

    ''' <summary>
    ''' Applies the non-Nothing entries with set-Mailbox, then reads the mailbox again with
    ''' get-Mailbox so that the returned object shows its state after the change.
    ''' </summary>
    Public Function SetMailbox(UserName As String, Password As String, ObjectId As String, Parameters As Dictionary(Of String, Object)) As Office365Mailbox Implements ImsOnLineProxy.SetMailbox
        DoConnections(UserName, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("set-Mailbox")

        For Each q In Parameters
            If Not q.Value Is Nothing Then
                cmdlet.Argument(q.Key) = q.Value
            End If
        Next
        cmdlet.Argument("Identity") = ObjectId

        Dim script = cmdlet.ToScript
        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)

        Dim verify = $"get-Mailbox '{If(ObjectId, String.Empty).EscapePSSingleQuotes()}'"
        ret = _proxy.CallExchangePowershellScript(_exchSessionID, verify, True)
        CheckReturnForErrors(ret, verify)
        Return ret.Value
    End Function
    ''' <summary>
    ''' Sets the mailbox language, date and time formats, and whether default folder names are
    ''' localised, through one CmdLet call.
    ''' </summary>
    Public Sub SetMailboxRegionalConfiguration(Username As String, Password As String, Identity As String, LocalizeDefaultFolderName As Boolean, Language As String, DateFormat As String, TimeFormat As String) Implements ImsOnLineProxy.SetMailboxRegionalConfiguration
        DoConnections(Username, Password)

        Dim cmdlet = New Proxies.Powershell.CmdLet("set-MailboxRegionalConfiguration")
        cmdlet.Argument("Identity") = Identity
        cmdlet.Argument("LocalizeDefaultFolderName") = LocalizeDefaultFolderName
        cmdlet.Argument("Language") = Language
        cmdlet.Argument("DateFormat") = DateFormat
        cmdlet.Argument("TimeFormat") = TimeFormat
        Dim script = cmdlet.ToScript
        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub

    ''' <summary>
    ''' Same pattern as SetDistributionGroup, for set-MailUser.
    ''' </summary>
    Public Sub SetMailUser(Username As String, Password As String, Identity As String, Parameters As Dictionary(Of String, Object)) Implements ImsOnLineProxy.SetMailUser
        DoConnections(Username, Password)
        Dim cmdlet = New Proxies.Powershell.CmdLet("set-MailUser")

        For Each q In Parameters
            If Not q.Value Is Nothing Then
                cmdlet.Argument(q.Key) = q.Value
            End If
        Next
        cmdlet.Argument("Identity") = Identity
        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_exchSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallExchangePowershellScript(_exchSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_exchSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
    End Sub
    ''' <summary>
    ''' Updates the user through update-MgUser in the MSOnline session, so the script variables are
    ''' set and removed there rather than in the Exchange session. When ReturnMsolUser is False it
    ''' returns Nothing without reading the user back.
    ''' </summary>
    Public Function SetMsolUser(UserName As String, Password As String, UPN As String, Parameters As Dictionary(Of String, Object), Optional ReturnMsolUser As Boolean = True) As MsolUser Implements ImsOnLineProxy.SetMsolUser
        DoConnections(UserName, Password)

        Dim cmdlet = New Proxies.Powershell.CmdLet("update-MgUser")
        If Not Parameters Is Nothing Then
            For Each q In Parameters
                If Not q.Value Is Nothing Then
                    cmdlet.Argument(q.Key) = q.Value
                End If
            Next
        End If
        cmdlet.Argument("UserID") = UPN

        Dim script = cmdlet.ToScript

        For Each kvp In script.ScriptVars
            _proxy.SetVariable(_msolSessionID, kvp.Key, kvp.Value)
        Next
        Dim ret = _proxy.CallMSOLPowershellScript(_msolSessionID, script.ScriptText, True)
        For Each kvp In script.ScriptVars
            _proxy.RemoveVariable(_msolSessionID, kvp.Key)
        Next
        CheckReturnForErrors(ret, cmdlet)
        If Not ReturnMsolUser Then
            Return Nothing
        End If
        ' The re-read uses the standard property list, so the returned user has the same fields as
        ' GetMsolUser apart from AccountSkus.
        Dim verify = $"get-MgUser -UserID '{UPN.EscapePSSingleQuotes()}' -Property {mgUserProps}"
        ret = _proxy.CallMSOLPowershellScript(_msolSessionID, verify, mgUserProps.Split(","c))
        CheckReturnForErrors(ret, verify)
        Return CType(ret.Value, MsolUser)
    End Function
    ''' <summary>
    ''' Sets a new password through the PasswordProfile hashtable. The Boolean interpolates as
    ''' "True" or "False", so the script gets PowerShell's $True or $False.
    ''' </summary>
    Public Sub SetMsolUserPassword(UserName As String, Password As String, ObjectId As String, NewPassword As String, Optional RequireUserToChangePassword As Boolean = False) Implements ImsOnLineProxy.SetMsolUserPassword
        DoConnections(UserName, Password)
        Dim cmdtext = $"update-MgUser -UserID '{If(ObjectId, String.Empty).EscapePSSingleQuotes()}' -PasswordProfile @{{password='{If(NewPassword, String.Empty).EscapePSSingleQuotes()}'; forceChangePasswordNextSignIn=${RequireUserToChangePassword}}}"
        Dim ret = _proxy.CallMSOLPowershellScript(_msolSessionID, cmdtext, True)
        CheckReturnForErrors(ret, cmdtext)
    End Sub


    ''' <summary>
    ''' Creates an enabled Graph user and returns it. An empty UserPassword is replaced by two GUID
    ''' strings joined together, 72 characters in all.
    ''' </summary>
    Public Function NewMsolUser(UserName As String, Password As String, UPN As String, DisplayName As String, Optional UsageLocation As String = "US",
                                Optional AlternateEmailAddresses As String() = Nothing, Optional ForceChangePassword As Boolean = False,
                                Optional PasswordNeverExpires As Boolean = False, Optional UserPassword As String = "") As MsolUser Implements ImsOnLineProxy.NewMsolUser
        DoConnections(UserName, Password)
        If String.IsNullOrEmpty(Password) Then
            Password = Guid.NewGuid.ToString & Guid.NewGuid.ToString
        End If
        Dim script As New StringBuilder("new-MgUser")
        If Not String.IsNullOrEmpty(UsageLocation) Then
            script.Append(" -UsageLocation '" & UsageLocation.EscapePSSingleQuotes() & "'")
        End If

        If String.IsNullOrEmpty(UserPassword) Then
            UserPassword = Guid.NewGuid.ToString & Guid.NewGuid.ToString
        End If

        script.Append(" -PasswordProfile @{Password='" & UserPassword.EscapePSSingleQuotes() & "'")
        ' ToLower gives $true or $false, for example "; ForceChangePasswordNextSignIn=$false}".
        script.Append("; ForceChangePasswordNextSignIn=$" & ForceChangePassword.ToString().ToLower() & "}")
        If PasswordNeverExpires Then
            ' Both policies are added together whenever PasswordNeverExpires is True.
            script.Append(" -PasswordPolicies 'DisablePasswordExpiration,DisableStrongPassword'")
        End If
        If Not AlternateEmailAddresses Is Nothing AndAlso AlternateEmailAddresses.Length <> 0 Then
            ' Each address is quoted separately and joined by commas, so two addresses give
            ' -OtherMails 'first','second'.
            script.Append($" -OtherMails '{String.Join("','", AlternateEmailAddresses.Select(Function(a) If(a, String.Empty).EscapePSSingleQuotes()))}'")
        End If
        script.Append(" -UserPrincipalName '" & UPN.EscapePSSingleQuotes() & "'")
        script.Append(" -DisplayName '" & DisplayName.EscapePSSingleQuotes() & "'")
        ' The mail nickname is the UPN's part before '@', so alias@domain gives alias. A UPN
        ' without '@' is used whole.
        script.Append(" -MailNickName '" & UPN.Split("@"c)(0).EscapePSSingleQuotes() & "'")
        script.Append(" -AccountEnabled:$true")
        Dim ret = _proxy.CallMSOLPowershellScript(_msolSessionID, script.ToString, True)
        CheckReturnForErrors(ret, script.ToString)
        Return CType(ret.Value, MsolUser)
    End Function
    ''' <summary>
    ''' Relays the client's exit so that consumers subscribe to this class rather than to the
    ''' client.
    ''' </summary>
    Private Sub _proxy_ProxyExited() Handles _proxy.ProxyExited
        RaiseEvent ProxyExited()
    End Sub

End Class
