Imports Migration.Base
Imports Ellerix.MSOL
Imports Ellerix.Proxies
Imports Ellerix.Proxies.Powershell
Imports uClient = UI.ConfigSettingsManager.UserSettingsManager
''' <summary>
''' Keeps two PowerShell proxy sessions, one for directory cmdlets run through Microsoft Graph and
''' one for Exchange Online, along with the connection flags and session ids that the public methods
''' check first. The cached lookups read hashtables that DoTenantCollection builds inside the
''' directory session. Callers therefore construct the helper, run DoTenantCollection, use the
''' finders, and finish with ShutdownProxys. The cached tables live only in the remote session, and
''' this class holds just their variable names.
''' </summary>
Public Class Office365Helper
    ''' <summary>
    ''' Client for every directory cmdlet. DoMSOLConnect creates it and ShutdownProxys sets it back
    ''' to Nothing, so MSOLProxy returns Nothing after shutdown.
    ''' </summary>
    Private _MSOLClient As Ellerix.Proxies.Powershell.ProxyClient = Nothing
    ''' <summary>
    ''' Client for every Exchange cmdlet. DoExchConnect creates it and ShutdownProxys sets it back
    ''' to Nothing.
    ''' </summary>
    Private _ExchClient As Ellerix.Proxies.Powershell.ProxyClient = Nothing
    ''' <summary>
    ''' Passed on every directory proxy call to pick the remote session. New Guid is Guid.Empty, and
    ''' it stays that way until DoMSOLConnect stores the id the proxy returns.
    ''' </summary>
    Private _MSOLSessionGuid As New Guid
    ''' <summary>
    ''' Picks the remote Exchange session on each Exchange call. It is empty until DoExchConnect
    ''' succeeds and is reset to empty at shutdown.
    ''' </summary>
    Private _ExchSessionGuid As New Guid
    ''' <summary>
    ''' Set only at the end of DoExchConnect and cleared in ShutdownProxys. Nearly every public
    ''' method throws when it is False.
    ''' </summary>
    Private _IsExchConnected As Boolean = False
    ''' <summary>
    ''' Set only at the end of DoMSOLConnect and cleared in ShutdownProxys. Together with the
    ''' Exchange flag, it forms the connection guard that every guarded method checks.
    ''' </summary>
    Private _IsMSOLConnected As Boolean = False
    ''' <summary>
    ''' Set when DoTenantCollection finishes, or by the constructor when the rule is waived. The
    ''' cached finders, the count properties and most live methods refuse to run while it is False.
    ''' </summary>
    Private _TenantCollectionDone As Boolean = False
    ''' <summary>
    ''' Both credentials are kept only so the two connect routines can read them. No other member
    ''' here reads them.
    ''' </summary>
    Private _UserName As String = String.Empty
    Private _Password As String = String.Empty
    ''' <summary>
    ''' ShutdownProxys removes each listed name from the Exchange session before closing it, then
    ''' clears the list.
    ''' </summary>
    Private _ExchPSVariables As New List(Of String)
    ''' <summary>
    ''' DoTenantCollection adds the three index table names. ShutdownProxys removes every listed
    ''' variable from the directory session, then empties the list.
    ''' </summary>
    Private _MSolPSVariables As New List(Of String)
    ''' <summary>
    ''' Stays DateTime.MinValue until a collection completes, so callers can tell whether the cache
    ''' was ever built.
    ''' </summary>
    Private _DateDataCollected As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Zero until DoTenantCollection stores the time it took from its first line to its last.
    ''' </summary>
    Private _DataCollectionTime As New TimeSpan
    ''' <summary>
    ''' Names the id-keyed table that the cached finders and MSOLUserCount read. It stays empty
    ''' until the collected index has been counted, and ShutdownProxys blanks it again.
    ''' </summary>
    Private _MsolVarName As String = String.Empty
    ''' <summary>
    ''' Read by ExchangeMailboxCount and by the two _OLD Exchange methods as the name of a table in
    ''' the Exchange session. ShutdownProxys resets it to an empty string.
    ''' </summary>
    Private _ExchVarName As String = String.Empty

    ''' <summary>
    ''' Each name carries a fresh GUID, so two instances never use the same PowerShell variable
    ''' names.
    ''' </summary>
    Public MSOLTempName As String = "MSOLUsersTEMP_" & Guid.NewGuid.ToString("N")
    ''' <summary>
    ''' Name of the table keyed by each user's Id, holding one user per key. The indexing script
    ''' fills it, AppendMSOLUserBasedOnVariableName adds or replaces entries, and
    ''' RemoveMSOLUserFromCollection deletes them.
    ''' </summary>
    Public MSOLUsersOnObjectID As String = "MSOLUsers_" & Guid.NewGuid.ToString("N")
    ''' <summary>
    ''' Name of the table keyed by address: the UPN, each other mail, and each proxy address without
    ''' its type prefix. Each value is an array of every user holding that address, so a count above
    ''' one marks an ambiguous address.
    ''' </summary>
    Public MSOLUsersOnAddress As String = "MSOLAddresses_" & Guid.NewGuid.ToString("N")
    ''' <summary>
    ''' Name of the table keyed by the local part before '@' of each indexed address. Each value is
    ''' an array of users, and several users can share one prefix.
    ''' </summary>
    Public MSOLUsersOnPrefix As String = "MSOLPrefix_" & Guid.NewGuid.ToString("N")
    ''' <summary>
    ''' Raised with a progress message at each stage of DoTenantCollection, from start through the
    ''' final user count.
    ''' </summary>
    Public Event DataCollectionStatus(ByRef Status As String)
    ''' <summary>
    ''' Used both as the -Property list for Get-MgUser and, split on commas, as the properties to
    ''' read back. Some calls also append AccountSkus.
    ''' </summary>
    Private graphProps As String = "assignedLicenses,assignedPlans,displayName,proxyAddresses,otherMails,accountEnabled,userPrincipalName,id,counter,city,department,givenname,surname,onPremisesImmutableId,office,phone,businessphone,mobilephone,passwordpolicies,preferredlanguage,postalcode,streetAddress,state,usageLocation,jobTitle,createdDateTime"
    ''' <summary>
    ''' Both sessions are opened here, MSOL first. A connection failure throws out of the
    ''' constructor.
    ''' </summary>
    Public Sub New(UserName As String, Password As String, Optional ByVal EnforceTenantCollectionRule As Boolean = True)
        ' The credentials are stored before connecting because both connect routines read them
        ' from these fields, not from parameters.
        _UserName = UserName
        _Password = Password
        ' Any exception from either connect routine leaves the constructor, so no half-built
        ' instance reaches the caller.
        DoMSOLConnect()
        DoExchConnect()
        ' Passing False marks collection as done without collecting, so the methods guarded by
        ' that flag run without calling DoTenantCollection.
        If EnforceTenantCollectionRule = False Then
            _TenantCollectionDone = True
        End If
    End Sub
    ''' <summary>
    ''' Exposed together with MSOLProxy so callers can run their own scripts in the same session
    ''' that holds the cached tables.
    ''' </summary>
    Public ReadOnly Property MSOLSessionGuid As Guid
        Get
            Return _MSOLSessionGuid
        End Get
    End Property
    ''' <summary>
    ''' Picks the extra -Filter clause that DoLiveSearch appends. All_Users adds none.
    ''' </summary>
    Public Enum SearchFilter
        All_Users = 0
        Enabled_Users = 1
        Disabled_Users = 2
        Unlicensed_Users = 3
    End Enum
    ''' <summary>
    ''' Identifies the Exchange session for callers that use ExchangeProxy directly. It is empty
    ''' after ShutdownProxys.
    ''' </summary>
    Public ReadOnly Property ExchSessionGuid As Guid
        Get
            Return _ExchSessionGuid
        End Get
    End Property
    ''' <summary>
    ''' Read live from the remote session on every access. It therefore reflects users appended to
    ''' or removed from the id table after collection, not only the count taken at collection time.
    ''' </summary>
    Public ReadOnly Property MSOLUserCount As Integer
        Get
            Dim iRetVar As Integer
            If _TenantCollectionDone AndAlso _IsMSOLConnected Then
                ' Counts entries in the PowerShell table named by _MsolVarName. Returns 0 when not
                ' connected, not collected, or the call fails.
                Dim ret = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${_MsolVarName}.count", True)
                If ret.Code = Net.HttpStatusCode.OK Then
                    ' The proxy wraps the result twice, and the inner Value holds the number the
                    ' count expression produced.
                    iRetVar = ret.Value.Value
                Else
                    iRetVar = 0
                End If
            Else
                iRetVar = 0
            End If
            Return iRetVar
        End Get
    End Property
    ''' <summary>
    ''' Follows the same pattern as MSOLUserCount, against the Exchange session and _ExchVarName. It
    ''' returns 0 unless collection is done, Exchange is connected and the count call returns OK.
    ''' </summary>
    Public ReadOnly Property ExchangeMailboxCount As Integer
        Get
            Dim iRetVar As Integer
            If _TenantCollectionDone AndAlso _IsExchConnected Then
                Dim ret = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, $"${_ExchVarName}.count", True)
                If ret.Code = Net.HttpStatusCode.OK Then
                    iRetVar = ret.Value.Value
                Else
                    iRetVar = 0
                End If
            Else
                iRetVar = 0
            End If
            Return iRetVar
        End Get
    End Property

    ''' <summary>
    ''' Zero until a collection finishes. Callers can show it next to DateDataCollected.
    ''' </summary>
    Public ReadOnly Property DataCollectionTime As TimeSpan
        Get
            Return _DataCollectionTime
        End Get
    End Property

    ''' <summary>
    ''' Hands out the live client so callers can issue their own calls. After ShutdownProxys it
    ''' returns Nothing.
    ''' </summary>
    Public ReadOnly Property MSOLProxy As Ellerix.Proxies.Powershell.ProxyClient
        Get
            Return _MSOLClient
        End Get
    End Property
    ''' <summary>
    ''' The Exchange counterpart of MSOLProxy. It returns Nothing once the session has been shut
    ''' down.
    ''' </summary>
    Public ReadOnly Property ExchangeProxy As Ellerix.Proxies.Powershell.ProxyClient
        Get
            Return _ExchClient
        End Get
    End Property
    ''' <summary>
    ''' Reports the flag that the guards test. It becomes False after ShutdownProxys even if the
    ''' remote session outlived a failed close.
    ''' </summary>
    Public ReadOnly Property IsMSOLConnected As Boolean
        Get
            Return _IsMSOLConnected
        End Get
    End Property
    Public ReadOnly Property IsExchangeConnected As Boolean
        Get
            Return _IsExchConnected
        End Get
    End Property

    ''' <summary>
    ''' DateTime.MinValue means no collection has completed on this instance.
    ''' </summary>
    Public ReadOnly Property DateDataCollected As DateTime
        Get
            Return _DateDataCollected
        End Get
    End Property

    ''' <summary>
    ''' Removes the entry keyed by the Guid form of ObjectID from the Exchange-side table named by
    ''' _ExchVarName. Only that remote table changes. No mailbox cmdlet is run.
    ''' </summary>
    Public Sub RemoveMailBoxUser_OLD(ObjectID As String)
        ' VB string equality treats Nothing as equal to String.Empty, so a Nothing ObjectID also
        ' throws here. The same holds for every "= String.Empty" guard in this class.
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")

        Dim value As [Return]
        ' The id is cast with [guid] inside the script, so text that is not a GUID makes the
        ' script fail and surfaces as a non-OK status.
        value = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, "$" & _ExchVarName & ".remove([guid]'" & ObjectID.EscapePSSingleQuotes() & "')", False)
        If value.Code <> Net.HttpStatusCode.OK Then
            ' A proxy-side exception arrives wrapped twice in the return and is rethrown as is, so
            ' the caller sees its original type.
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Permanently deletes an already-deleted directory object. The cache is not touched.
    ''' </summary>
    Public Sub PurgeDeletedMSOLUser(ObjectID As String)
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")

        Dim value As [Return]
        ' The id goes into a single-quoted literal after EscapePSSingleQuotes. No variable
        ' expansion happens inside single quotes in PowerShell.
        Dim script = $"Remove-MgDirectoryDeletedItem -DirectoryObjectID '{ObjectID.EscapePSSingleQuotes()}'"
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, script, False)
        ' A proxy-side exception is rethrown as is. Otherwise the status is reported with its
        ' number and enum name.
        If value.Code <> Net.HttpStatusCode.OK Then
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
    End Sub


    ''' <summary>
    ''' Deletes the user in the directory through Graph, then removes it from the id-keyed cache.
    ''' The address and prefix tables are left as they were.
    ''' </summary>
    Public Sub RemoveMsolUser(ObjectID As String)
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")

        Dim value As [Return]
        Dim script = $"remove-MgUser -UserID '{ObjectID.EscapePSSingleQuotes()}'"
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, script, False)
        ' The cache entry is removed only after the Graph delete succeeds.
        If value.Code = Net.HttpStatusCode.OK Then
            ' If the cache removal throws, the exception escapes even though the directory delete
            ' has already succeeded.
            RemoveMSOLUserFromCollection(ObjectID)
        Else
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the id-keyed table is updated. The address and prefix tables still reference the
    ''' removed user.
    ''' </summary>
    Public Sub RemoveMSOLUserFromCollection(ObjectID As String)
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")

        Dim value As [Return]
        ' Hashtable.Remove does nothing for a key that is absent, so removing an id that was never
        ' cached still comes back OK.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & _MsolVarName & ".remove([guid]'" & ObjectID.EscapePSSingleQuotes() & "')", False)
        If value.Code <> Net.HttpStatusCode.OK Then
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resolves one directory user from several identifiers by running a helper function inside the
    ''' session against the three index tables. Unlike the other finders, it runs no connection or
    ''' collection checks before calling the proxy. The result is Nothing on any non-OK status or
    ''' when the identifiers point at different users.
    ''' </summary>
    Public Function FindO365User(ObjectID As Guid, PrimarySMTP As String, OtherAddresses() As String, LogonID As String, UPN As String, MailAlias As String) As MsolUser
        Dim value As [Return]
        ' Must match the function name declared in the script below and the cmdlet built further
        ' down, or the lookup calls a function that does not exist.
        Const funcName = "BatchWiz_FindUser"

        ' Checks whether BatchWiz_FindUser already exists in this session. Its definition must
        ' contain both the marker string and this instance's id-keyed table name. The table names
        ' carry a fresh GUID per instance, so a copy defined by another instance points at
        ' different tables and gets redefined here.
        Dim defined = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "if (get-command " & funcName & " function -ErrorAction SilentlyContinue | ?{$_.Definition -match '727F767D-948D-44E3-8805-FCE261DF1ED7' -and $_.Definition -match '" & MSOLUsersOnObjectID & "'}){$True} else {$False}", True)
        ' The definition is sent only when the check succeeds and reports False. If the check call
        ' itself fails, the lookup goes ahead with whatever function the session already has.
        If defined.Code = Net.HttpStatusCode.OK AndAlso defined.Value.ToCoreType.Value = False Then
            ' An XML literal carries the script so that embedded expressions can splice in this
            ' instance's table names. Its .Value gives the plain script text.
            Dim funcdef = <script>
function BatchWiz_FindUser {
    #funcID = '727F767D-948D-44E3-8805-FCE261DF1ED7'
    param ([Guid]$objectID, [String]$primarySMTP, $otherAddresses = @(), $userPrefixes = @())

    $retPrimary = $null
    $retOthers = $null
    $retPrefix = $null
    $ret = @()

    if (($objectID -ne [Guid]::Empty) -and $<%= MSOLUsersOnObjectID %>.Contains($objectID.ToString())) {
        return $<%= MSOLUsersOnObjectID %>[$objectID.ToString()]}
    else {
        if ($<%= MSOLUsersOnAddress %>.Contains($primarySMTP)) {
            if ($<%= MSOLUsersOnAddress %>[$primarySMTP].Count -eq 1) {
                $ret += $<%= MSOLUsersOnAddress %>[$primarySMTP]}
            elseif ($<%= MSOLUsersOnAddress %>[$primarySMTP].Count -gt 1) {
                $ret +=  $null}
            }
        else {
            foreach ($addr in $otheraddresses) {
                if ($<%= MSOLUsersOnAddress %>.Contains($addr)) {
                    if ($<%= MSOLUsersOnAddress %>[$addr].Count -eq 1) { 
                        $ret += $<%= MSOLUsersOnAddress %>[$addr];}
                    elseif ($<%= MSOLUsersOnAddress %>[$addr].Count -gt 1) { 
                        $ret += $null; }
                    }
                }

            foreach ($prefix in $userPrefixes) {
                if ($<%= MSOLUsersOnPrefix %>.Contains($prefix)) { 
                    if ($<%= MSOLUsersOnPrefix %>[$prefix].Count -eq 1) {
                        $ret += $<%= MSOLUsersOnPrefix %>[$prefix]}
                    elseif ($<%= MSOLUsersOnPrefix %>[$prefix].Count -gt 1) {
                        $ret += $null}
                }
            }

        }

        $oid = $null
        $retObj = $null
        foreach ($value in $ret) {
            if ($value -ne $null) {
                if ($oid -eq $null) {
                    $oid = $value.Id
                    $retObj = $value}
                elseif ($oid -ine $value.Id) {
                    return $null}
                }
            }
        return $retObj
        }
    }

                     </script>
            ' Sending the definition only declares the function. Nothing runs against the tables
            ' yet.
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, funcdef.Value, False)
            If value.Code <> Net.HttpStatusCode.OK Then
                ' Only a failure carrying an exception is rethrown. Any other failed status falls
                ' through to the lookup.
                If value.ValueType.IsAssignableFrom(GetType(Exception)) Then _
                    Throw value.Value.ToSimplifiedException
            End If
        End If
        ' Holds candidate local parts, compared case-insensitively so that JDoe and jdoe are sent
        ' only once.
        Dim arrayVal = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase())
        ' HashSet allows Nothing, so a missing LogonID or MailAlias adds a Nothing entry.
        arrayVal.Add(LogonID)
        arrayVal.Add(MailAlias)
        ' Only text before the first '@' is taken. A UPN such as name@domain contributes name, and
        ' a UPN without '@' contributes nothing.
        If Not String.IsNullOrEmpty(UPN) AndAlso UPN.Contains("@") Then arrayVal.Add(UPN.Substring(0, UPN.IndexOf("@")))
        If Not String.IsNullOrEmpty(PrimarySMTP) AndAlso PrimarySMTP.Contains("@") Then arrayVal.Add(PrimarySMTP.Substring(0, PrimarySMTP.IndexOf("@")))
        If (OtherAddresses IsNot Nothing) Then
            For i = 0 To OtherAddresses.Length - 1
                If Not String.IsNullOrEmpty(OtherAddresses(i)) AndAlso OtherAddresses(i).Contains("@") Then
                    ' Strips a type prefix such as smtp: before the local part is taken, so
                    ' SMTP:bob@d becomes bob@d and adds bob. The element is rewritten in the
                    ' caller's array, so the caller sees the stripped address afterwards, and the
                    ' stripped form is also what otherAddresses receives.
                    If System.Text.RegularExpressions.Regex.IsMatch(OtherAddresses(i), "^[^@:]+:[^@]+@") Then
                        OtherAddresses(i) = OtherAddresses(i).Substring(OtherAddresses(i).IndexOf(":") + 1)
                    End If
                    arrayVal.Add(OtherAddresses(i).Substring(0, OtherAddresses(i).IndexOf("@")))
                End If
            Next i
        End If
        ' Argument names match the PowerShell function's parameters. ObjectID is passed as a Guid,
        ' matching [Guid]$objectID, so Guid.Empty skips the id table.
        Dim cmdLet As New Ellerix.Proxies.Powershell.CmdLet(funcName,
                        New Ellerix.Proxies.Powershell.CmdletArg() {
                            New Object() {"objectID", ObjectID},
                            New String() {"primarySMTP", PrimarySMTP},
                            New Object() {"otherAddresses", OtherAddresses},
                            New Object() {"userPrefixes", arrayVal.ToArray()}})
        Dim scriptObj = cmdLet.ToScript

        ' Arguments reach the session as variables named by the cmdlet script. They are removed
        ' after the call so repeated lookups don't leave them behind.
        For Each x In scriptObj.ScriptVars
            _MSOLClient.SetVariable(_MSOLSessionGuid, x.Key, x.Value)

        Next
        ' The split property list controls which properties are carried back into the MsolUser.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, scriptObj.ScriptText, graphProps.Split(","))

        ' Removal runs whether or not the lookup succeeded, because the status is examined only
        ' afterwards.
        For Each x In scriptObj.ScriptVars
            _MSOLClient.RemoveVariable(_MSOLSessionGuid, x.Key)

        Next

        ' A failed lookup returns Nothing instead of throwing, so callers cannot tell "no match"
        ' from "call failed".
        If value.Code = Net.HttpStatusCode.OK Then
            Return value.Value
        Else
            Return Nothing
        End If
    End Function

    Public Function FindUserBasedOnEmailAddress(EmailAddress As String) As List(Of MsolUser)
        ' An empty or Nothing address throws before any session check.
        If EmailAddress = String.Empty Then Throw New Exception("An email address is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        ' Fallbacks run in order: exact alternate email, exact sign-in name, proxy address
        ' containing the full text, then proxy address containing only the local part. Each step
        ' runs only if the previous call succeeded and matched nothing.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"foreach ($i in ${_MsolVarName}.values){{if ($i.AlternateEmailAddresses -eq '{EmailAddress.EscapePSSingleQuotes()}') {{$i}}}}", True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 0 Then
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"foreach ($i in ${_MsolVarName}.values){{if ($i.SignInName -eq '{EmailAddress.EscapePSSingleQuotes()}') {{$i}}}}", True)
        End If
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 0 Then
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"foreach ($i in ${_MsolVarName}.values){{if ($i.ProxyAddresses -like '*{EmailAddress.EscapePSSingleQuotes()}*') {{$i}}}}", True)
        End If
        ' Example: for jane@d with no alternate or sign-in match, step three finds proxy addresses
        ' containing jane@d, and step four finds those containing just jane, which also catches
        ' addresses like janet@d. Without an '@', the fourth step is skipped.
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 0 AndAlso EmailAddress.Contains("@") Then
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"foreach ($i in ${_MsolVarName}.values){{if ($i.ProxyAddresses -like '*{EmailAddress.Split("@")(0).EscapePSSingleQuotes()}*') {{$i}}}}", True)
        End If

        ' Cached finders return an empty list, never Nothing, when there is no match or the call
        ' fails.
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            ' With several results the proxy returns a list. Each TypelessObject is returned as
            ' MsolUser, relying on the conversion from TypelessObject to the lambda's declared
            ' return type.
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            valueObject = New List(Of MsolUser)
        End If
        Return valueObject
    End Function
    ''' <summary>
    ''' Lists cached users whose display name starts with DRU_. PowerShell's -like ignores case, so
    ''' dru_ names match too.
    ''' </summary>
    Public Function FindDryRunUsers() As List(Of MsolUser)
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        ' Only display name, UPN and Id are selected, so only those three properties come back
        ' from the session.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${_MsolVarName}.values|?{{$_.displayname -like 'DRU_*'}}|select displayname,UserPrincipalName,id ", True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            valueObject = New List(Of MsolUser)
        End If
        Return valueObject
    End Function
    Public Function findUserBasedOnUPN(Upn As String) As List(Of MsolUser)
        If Upn = String.Empty Then Throw New Exception("A UPN is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        ' Substring match on the UPN. If nothing matches and the input has an '@', the local part
        ' is tried instead. Without an '@', the method returns an empty list at once.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & _MsolVarName & ".values | ?{$_.UserPrincipalName -like '*" & Upn.EscapePSSingleQuotes & "*'}", True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 0 Then
            If Upn.Contains("@") Then
                ' Example: admin@d with no hit is retried as *admin*, which matches any cached UPN
                ' that contains admin.
                value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & _MsolVarName & ".values | ?{$_.UserPrincipalName -like '*" & Upn.Split("@")(0).EscapePSSingleQuotes & "*'}", True)
            Else
                valueObject = New List(Of MsolUser)
                ' Jumps past the result mapping with the empty list already assigned.
                GoTo ToReturnNull
            End If
        End If
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            valueObject = New List(Of MsolUser)
        End If
ToReturnNull:
        Return valueObject
    End Function
    Public Function RefreshMSOLUserInCache(ObjectID As String) As MsolUser
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As MsolUser
        ' A fresh name on each call keeps repeated refreshes from reading one another's temp
        ' variable.
        Dim TmpName As String = "TEMP_" & Guid.NewGuid.ToString("N")
        Dim value As [Return]
        ' The fetched user goes into a temp variable. It is then written into the id-keyed cache,
        ' read back as the return value, and the temp variable removed. Only the id-keyed table is
        ' written. The address and prefix tables keep their earlier entries.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${TmpName} = Get-MgUser -UserId '{ObjectID.EscapePSSingleQuotes()}' -Property {graphProps}", False)
        If value.Code = Net.HttpStatusCode.OK Then
            ' Writes the fetched user into the id table by its Id. An existing entry for that id
            ' is replaced rather than duplicated.
            AppendMSOLUserBasedOnVariableName(TmpName)
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${TmpName}", True)
            If value.Code = Net.HttpStatusCode.OK Then
                valueObject = value.Value
                ' The result of Remove-Variable is not checked. The user is returned even if the
                ' cleanup call fails.
                value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"Remove-Variable {TmpName}", False)
            Else
                If TypeOf value.Value.Value Is Exception Then
                    Throw CType(value.Value.Value, Exception)
                Else
                    Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
                End If
            End If
        Else
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
        Return valueObject
    End Function
    Public Function NewMsolUser(UPN As String, DisplayName As String, Optional UsageLocation As String = "US", Optional AlternateEmailAddresses() As String = Nothing, Optional ForceChangePassword As Boolean = False, Optional PasswordNeverExpires As Boolean = False, Optional UserPassword As String = "", Optional DontUpdateCache As Boolean = False) As MsolUser
        ' Checks run in the same order as elsewhere: argument, connection state, then collection
        ' state.
        If UPN = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As MsolUser
        Dim SB As New System.Text.StringBuilder
        ' Used only in the cache-updating mode. A fresh name on each call keeps repeated creations
        ' apart.
        Dim TmpName As String = "TEMP_" & Guid.NewGuid.ToString("N")
        Dim value As [Return]
        ' With DontUpdateCache the cmdlet output is returned by the call itself. Otherwise it is
        ' captured in a temp variable, added to the cache, then read back with the wider property
        ' list.
        If DontUpdateCache Then
            SB.Append("new-MgUser")
        Else
            SB.Append($"${TmpName} = new-MgUser")
        End If
        ' UsageLocation defaults to US. Passing an empty string or Nothing leaves the parameter
        ' out entirely.
        If String.IsNullOrEmpty(UsageLocation) = False Then SB.Append($" -UsageLocation '{UsageLocation.EscapePSSingleQuotes()}'")

        ' With no password given, a random one is built from two GUID strings (72 characters). The
        ' caller never learns it.
        If String.IsNullOrEmpty(UserPassword) = True Then UserPassword = Guid.NewGuid.ToString() & Guid.NewGuid.ToString()
        ' Opens the PasswordProfile hashtable, which the next line closes. The password sits in a
        ' single-quoted literal after escaping.
        SB.Append($" -PasswordProfile @{{Password='{UserPassword.EscapePSSingleQuotes}'")
        ' Renders as $true or $false, which PowerShell reads as booleans inside the hashtable.
        SB.Append($"; ForceChangePasswordNextSignIn=${ForceChangePassword.ToString.ToLower()}}}")
        ' Both policies are set together in one quoted value. Neither can be set without the other
        ' through this method.
        If PasswordNeverExpires Then SB.Append($" -PasswordPolicies 'DisablePasswordExpiration,DisableStrongPassword'")
        ' Each address is escaped and the list is joined into quoted items: a and b give
        ' -OtherMails 'a','b'. An empty array adds nothing.
        If AlternateEmailAddresses IsNot Nothing AndAlso AlternateEmailAddresses.Length <> 0 Then SB.Append($" -OtherMails '{String.Join("','", AlternateEmailAddresses.Select(Function(a) a.EscapePSSingleQuotes()))}'")
        SB.Append($" -UserPrincipalName '{UPN.EscapePSSingleQuotes()}'")
        SB.Append($" -DisplayName '{DisplayName.EscapePSSingleQuotes()}'")
        ' The mail nickname is the UPN's local part. A UPN without '@' is used whole.
        SB.Append($" -MailNickName '{UPN.Split("@")(0).EscapePSSingleQuotes()}'")
        ' Every account created here starts enabled. No parameter can change that.
        SB.Append($" -AccountEnabled:$true")
        Dim s = SB.ToString()

        ' True is passed when the cmdlet's own output is the result. The assignment form passes
        ' False because the user is read back from the temp variable afterwards.
        If DontUpdateCache Then
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, s, True)
        Else
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, s, False)
        End If

        If value.Code = Net.HttpStatusCode.OK Then
            If DontUpdateCache = False Then
                AppendMSOLUserBasedOnVariableName(TmpName)
                ' The read-back asks for the Graph properties plus AccountSkus, so the returned
                ' user carries the same fields as the live finders.
                value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & TmpName, graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
            End If
            If value.Code = Net.HttpStatusCode.OK Then
                valueObject = value.Value
                ' The temp variable exists only in the cache-updating mode, so cleanup is skipped
                ' otherwise. The cleanup result is not checked.
                If DontUpdateCache = False Then
                    value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "Remove-Variable " & TmpName, False)
                End If
            Else
                If TypeOf value.Value.Value Is Exception Then
                    Throw CType(value.Value.Value, Exception)
                Else
                    Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
                End If
            End If
        Else
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
        Return valueObject
    End Function
    ''' <summary>
    ''' Copies the single user held in a named session variable into the id-keyed table. That
    ''' variable must hold one object with an Id, because its Id becomes the key. The address and
    ''' prefix tables are not touched.
    ''' </summary>
    Public Sub AppendMSOLUserBasedOnVariableName(VarName As String)
        If VarName = String.Empty Then Throw New Exception("A VarName is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim value As [Return]
        ' Assigning by Id replaces an existing cache entry or adds a new one. Duplicates by Id
        ' cannot arise.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${_MsolVarName}[${VarName}.Id] = ${VarName}", False)
        If value.Code = Net.HttpStatusCode.OK Then
            Exit Sub
        Else
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the user straight from the directory, ignoring the cache, yet it still requires
    ''' collection to be done first.
    ''' </summary>
    Public Function FindMSOLUserByObjectID_Live(ObjectID As String) As MsolUser
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As MsolUser
        Dim value As [Return]
        ' -Property limits what Graph returns. The split list plus AccountSkus tells the proxy
        ' which properties to carry back into the MsolUser.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"Get-MgUser -UserId '{ObjectID.EscapePSSingleQuotes()}' -Property {graphProps}", graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
        ' Exactly one result is required, otherwise Nothing is returned.
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = value.Value
            Return valueObject
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Asks Exchange directly and ignores any cached table. Get-Mailbox -Identity accepts several
    ''' identity forms, so the value is sent as text.
    ''' </summary>
    Public Function FindMailboxByObjectID_Live(ObjectID As String) As Office365Mailbox
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As Office365Mailbox
        Dim value As [Return]
        value = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, "Get-Mailbox -Identity '" & ObjectID.EscapePSSingleQuotes() & "'", True)
        ' Zero results and several results both give Nothing, so an ambiguous identity looks the
        ' same as a missing one.
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then

            valueObject = value.Value
            Return valueObject
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Looks up the Exchange-side table by a [guid] key and returns Nothing unless exactly one
    ''' object comes back.
    ''' </summary>
    Public Function FindMailboxByObjectID_OLD(ObjectID As String) As Office365Mailbox
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As Office365Mailbox
        Dim value As [Return]
        value = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, "$" & _ExchVarName & "[[guid] '" & ObjectID.EscapePSSingleQuotes() & "']", True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = value.Value
            Return valueObject
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Cache lookup by id, with the key cast to [guid]. Text that is not a GUID makes the script
    ''' fail, and that failure is returned as Nothing rather than thrown.
    ''' </summary>
    Public Function FindUserByObjectID(ObjectID As String) As MsolUser
        If ObjectID = String.Empty Then Throw New Exception("A ObjectID is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As MsolUser
        Dim value As [Return]
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & _MsolVarName & "[[guid]'" & ObjectID.EscapePSSingleQuotes() & "']", True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = value.Value
            Return valueObject
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Unlike the cached finders, this returns Nothing when nothing matches or the call fails.
    ''' </summary>
    Public Function FindUserBasedOnDisplayName_Live(DisplayName As String) As List(Of MsolUser)
        If DisplayName = String.Empty Then Throw New Exception("A DisplayName is required")
        ' No collection check here, so this finder works straight after the constructor.
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")

        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        ' Graph's -Search requires the eventual consistency level. The search runs against the
        ' directory, not the cached table.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"Get-MgUser -Search 'DisplayName:{DisplayName.EscapePSSingleQuotes}' -ConsistencyLevel eventual -Property {graphProps}", graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            Return Nothing
        End If
        Return valueObject
    End Function

    ''' <summary>
    ''' Exact display-name match over the cached table. PowerShell's -eq ignores case for strings.
    ''' It returns Nothing, not an empty list, when nothing matches or the call fails.
    ''' </summary>
    Public Function FindUserBasedOnDisplayName(DisplayName As String) As List(Of MsolUser)
        If DisplayName = String.Empty Then Throw New Exception("A DisplayName is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"foreach ($i in ${_MsolVarName}.values){{if ($i.DisplayName -eq '{DisplayName.EscapePSSingleQuotes()}') {{$i}}}}", graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            Return Nothing
        End If
        Return valueObject
    End Function

    ''' <summary>
    ''' Asks Exchange directly for the one mailbox matching an address. It returns Nothing on no
    ''' match or on a failed call, and it throws when several mailboxes match.
    ''' </summary>
    Public Function DoLiveMailboxSearchOnUPN(Address As String) As Office365Mailbox
        If Address = String.Empty Then Throw New Exception("A search string is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")
        Dim valueObject As Office365Mailbox
        Dim value As [Return]
        Dim PrimaryAddress As String = EscapeForDoubleQuotedFilter(Address)
        ' Matches on UPN, on any smtp address starting with the text, or on the primary SMTP
        ' address. More than one hit throws with the display names listed, since no single mailbox
        ' can be chosen.
        Dim CMD = "Get-Mailbox -Filter ""UserPrincipalName -eq '" & PrimaryAddress & "' -or EmailAddresses -like 'smtp:" & PrimaryAddress & "*' -or PrimarySmtpAddress -eq '" & PrimaryAddress & "'"""
        value = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, CMD, True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = value.Value
            Return valueObject
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            ' The message lists each match by display name, one per line, after a blank line.
            Dim errStr = "While searching for " & Address & " we found more than one object matching that address and therefore cannot select this object. The objects matching were:" & vbCrLf & vbCrLf
            For Each x As Office365Mailbox In value.Value.ToComplexList()
                errStr &= x.DisplayName & vbCrLf
            Next
            Throw New Exception(errStr)
        Else
            Return Nothing
        End If
    End Function
    Public Function DoLiveMailboxSearch(SearchString As String, MaxResults As Integer) As List(Of Office365Mailbox)
        If SearchString = String.Empty Then Throw New Exception("A search string is required")
        ' Zero or a negative value throws, since the value goes straight into -ResultSize.
        If MaxResults <= 0 Then Throw New Exception("A valid Max Result is required")
        ' No collection check here, so mailbox searches can run before DoTenantCollection.
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")

        Dim valueObject As List(Of Office365Mailbox)
        Dim value As [Return]
        Dim CMD = String.Empty
        If SearchString.StartsWith("filter:", StringComparison.InvariantCultureIgnoreCase) Then
            ' Text after the "filter:" prefix is passed as the filter expression. It is escaped
            ' only for the surrounding double-quoted string.
            CMD = "Get-Mailbox -Filter """ & EscapeForDoubleQuotedString(SearchString.Replace("filter:", "")) & """ -ResultSize " & MaxResults.ToString
        Else
            Dim EscapedSearch As String = EscapeForDoubleQuotedFilter(SearchString)
            ' Example: jo gives DisplayName -like 'jo*' -or EmailAddresses -like 'smtp:jo*',
            ' capped at MaxResults by -ResultSize.
            CMD = "Get-Mailbox -Filter ""DisplayName -like '" & EscapedSearch & "*' -or EmailAddresses -like 'smtp:" & EscapedSearch & "*'"" -ResultSize " & MaxResults.ToString
        End If
        value = _ExchClient.CallExchangePowershellScript(_ExchSessionGuid, CMD, True)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of Office365Mailbox)
            Dim ret As Office365Mailbox = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of Office365Mailbox)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As Office365Mailbox
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            ' Returns Nothing, not an empty list, when nothing matches or the call fails.
            Return Nothing
        End If
        Return valueObject
    End Function

    ''' <summary>
    ''' Searches the directory live by display name with an optional account filter, returning at
    ''' most what one Graph page holds, sized by MaxResults.
    ''' </summary>
    Public Function DoLiveSearch(SearchString As String, MaxResults As Integer, Filter As SearchFilter) As List(Of MsolUser)
        If SearchString = String.Empty Then Throw New Exception("A search string is required")
        If MaxResults <= 0 Then Throw New Exception("A valid Max Result is required")
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        If _TenantCollectionDone = False Then Throw New Exception("You must collect Tenant data first by calling DoTenantCollection before you can call this method")

        Dim valueObject As List(Of MsolUser)
        Dim value As [Return]
        ' MaxResults is passed as -PageSize. Without -All, Get-MgUser returns only the first page.
        Dim CMD = $"Get-MgUser -Search 'DisplayName:{SearchString.EscapePSSingleQuotes}' -ConsistencyLevel eventual -PageSize {MaxResults}"
        Select Case Filter
            Case SearchFilter.Disabled_Users
                CMD &= " -Filter 'accountEnabled eq false'"
            Case SearchFilter.Enabled_Users
                CMD &= " -Filter 'accountEnabled eq true'"
            Case SearchFilter.Unlicensed_Users
                ' Single quotes keep PowerShell from expanding $count. Counting on
                ' assignedLicenses is a Graph advanced query, which needs the eventual consistency
                ' level already set above.
                CMD &= " -Filter 'assignedLicenses/$count eq 0'  -CountVariable unlicensedUserCount"
            ' Adds no filter, so every user the search finds is returned.
            Case SearchFilter.All_Users

        End Select
        ' -Property is appended last so that it follows whichever filter was added.
        CMD &= $" -Property {graphProps}"
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, CMD, graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
        If value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount = 1 Then
            valueObject = New List(Of MsolUser)
            Dim ret As MsolUser = value.Value
            valueObject.Add(ret)
        ElseIf value.Code = Net.HttpStatusCode.OK AndAlso value.ValueCount > 1 Then
            valueObject = New List(Of MsolUser)
            valueObject.AddRange(value.Value.ToComplexList.Select(Function(__ As TypelessObject) As MsolUser
                                                                      Return __
                                                                  End Function).ToArray)
        Else
            Return Nothing
        End If
        Return valueObject
    End Function

    Public Sub DoTenantCollection()

        ' The start time is taken before the connection check, so the measured time covers the
        ' whole method.
        Dim startTime As DateTime = DateTime.Now
        If _IsExchConnected = False OrElse _IsMSOLConnected = False Then Throw New Exception("The powershell sessions are not in the connected state.")
        Dim value As [Return]
        ' Progress is reported through DataCollectionStatus at each stage, so a handler can follow
        ' a long collection.
        RaiseEvent DataCollectionStatus("Starting Office 365 Tenant Data Collection")
        Dim CollectedUserCount As Integer
        RaiseEvent DataCollectionStatus("Collecting MSOL Users..(~1 Min per 10K objects)")
        CollectedUserCount = 0
        ' The index names are registered before fetching so ShutdownProxys removes them. They are
        ' unregistered again if the fetch fails.
        _MSolPSVariables.Add(MSOLUsersOnObjectID)
        _MSolPSVariables.Add(MSOLUsersOnAddress)
        _MSolPSVariables.Add(MSOLUsersOnPrefix)

        ' The raw users land in a temp variable that the indexing script reads. It is not
        ' registered for removal.
        value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, $"${MSOLTempName} = Get-MgUser -all -Property {graphProps}", graphProps.Split(",").Concat({"AccountSkus"}).ToArray)
        If value.Code = Net.HttpStatusCode.OK Then

            RaiseEvent DataCollectionStatus("Indexing MSOL User Data...")

            ' The script resets all three tables to empty first, so a second collection replaces
            ' the earlier index. Each user is stored once by Id. Its addresses go into a
            ' case-insensitive set so one user is not listed twice under the same key, and each
            ' address and each local part then get that user appended. Example: proxy SMTP:Jo@d
            ' and UPN jo@d collapse into one address, giving address key jo@d and prefix key Jo,
            ' each holding the user once.
            Dim indexScript = <script>
[system.reflection.assembly]::LoadWithPartialName("System.Collections.Generic");
$<%= MSOLUsersOnObjectID %> = @{};
$<%= MSOLUsersOnAddress %> = @{};
$<%= MSOLUsersOnPrefix %> = @{};
$<%= MSOLTempName %> | foreach {
    $<%= MSOLUsersOnObjectID %>[$_.Id] = $_;
                        
    $prefixes = new-object system.collections.generic.hashset[string]([System.StringComparer]::OrdinalIgnoreCase);
    $addresses = new-object system.collections.generic.hashset[string]([System.StringComparer]::OrdinalIgnoreCase);
    $addresses.add($_.UserPrincipalName)
    foreach ($addr in $_.OtherMails) { $addresses.add($addr) }
    foreach ($addr in $_.ProxyAddresses) { $addresses.add($addr.substring($addr.indexof(':') + 1)) }

    foreach ($addr in $addresses) {
        if ($<%= MSOLUsersOnAddress %>.ContainsKey($addr)) {
            $<%= MSOLUsersOnAddress %>[$addr] += $_
        }
        else {
            $<%= MSOLUsersOnAddress %>[$addr] = @($_)
        }
        if ($addr.Contains('@')) {
            $prefixes.add($addr.substring(0, $addr.indexof('@')))
        }
    }

    foreach ($prefix in $prefixes) {
        if ($<%= MSOLUsersOnPrefix %>.ContainsKey($prefix)) {
            $<%= MSOLUsersOnPrefix %>[$prefix] += $_ }
        else {
            $<%= MSOLUsersOnPrefix %>[$prefix] = @($_) }
    }                                    
}

                         </script>
            ' A failed indexing run throws, leaving the names registered for cleanup and
            ' _TenantCollectionDone unchanged.
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, indexScript.Value, False)
            If value.Code <> Net.HttpStatusCode.OK Then
                If TypeOf value.Value.Value Is Exception Then
                    Throw CType(value.Value.Value, Exception)
                Else
                    Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
                End If
            End If

            ' The id-table count becomes the collected user count.
            value = _MSOLClient.CallMSOLPowershellScript(_MSOLSessionGuid, "$" & MSOLUsersOnObjectID & ".count", True)
            ' Only a successful count marks the cache as ready for the finders.
            If value.Code = Net.HttpStatusCode.OK Then

                ' Cached lookups use this name. It is set only once the index has been built and
                ' counted.
                _MsolVarName = MSOLUsersOnObjectID
                CollectedUserCount = value.Value.Value

                RaiseEvent DataCollectionStatus("Completed MSOL User collection with a total of " & value.Value.Value.ToString & " MSOL Users")
            Else
                If TypeOf value.Value.Value Is Exception Then
                    Throw CType(value.Value.Value, Exception)
                Else
                    Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
                End If
            End If
        Else
            _MSolPSVariables.Remove(MSOLUsersOnObjectID)
            _MSolPSVariables.Remove(MSOLUsersOnAddress)
            _MSolPSVariables.Remove(MSOLUsersOnPrefix)
            If TypeOf value.Value.Value Is Exception Then
                Throw CType(value.Value.Value, Exception)
            Else
                If value.Value Is Nothing = False Then
                    If value.ValueType Is GetType(Exception) Then
                        ' A core-typed payload is unwrapped to its plain value for the message.
                        ' Other payloads use their string form.
                        If value.Value.IsCoreType Then
                            Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code) & ". " & value.Value.ToCoreType.Value.ToString)
                        Else
                            Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code) & ". " & value.Value.ToString)
                        End If
                    Else
                        Throw New Exception("The Powershell Proxy returned an error. Error: " & value.Code.ToString & " - " & System.Enum.GetName(GetType(System.Net.HttpStatusCode), value.Code))
                    End If
                End If

            End If
        End If
        ' Collection time is measured from the start of this method and includes the fetch and the
        ' indexing.
        _TenantCollectionDone = True
        ' Both timestamps use local time, and the collection time is taken from the same clock as
        ' startTime.
        _DateDataCollected = DateTime.Now
        _DataCollectionTime = DateTime.Now.Subtract(startTime)
    End Sub
    ''' <summary>
    ''' Each session is torn down in its own Try, so an Exchange failure does not stop the MSOL
    ''' cleanup. Errors are swallowed. Finally resets the state either way, after which every
    ''' connection-guarded method throws.
    ''' </summary>
    Public Sub ShutdownProxys()
        Try
            ' Variables and the session are removed only while the flag says connected, so a
            ' second shutdown call skips the remote work and only resets state.
            If _IsExchConnected = True Then

                ' Session variables are removed before the session is closed.
                If _ExchPSVariables.Count <> 0 Then
                    For Each varName In _ExchPSVariables
                        _ExchClient.RemoveVariable(_ExchSessionGuid, varName)
                    Next varName
                End If
                ' The remote session is closed before the proxy link is dropped, because the close
                ' travels over that link.
                _ExchClient.CloseExchangePowershellSession(_ExchSessionGuid)
                _ExchClient.DisconnectFromProxy()

                _ExchClient = Nothing

            End If
        Catch ex As Exception
        Finally
            _IsExchConnected = False
            ' Assigning Nothing to a Guid gives Guid.Empty.
            _ExchSessionGuid = Nothing
            ' With the table name cleared, ExchangeMailboxCount and the Exchange-side lookups no
            ' longer point at any remote table.
            _ExchVarName = ""
            _ExchPSVariables.Clear()
        End Try
        Try
            ' The MSOL side runs whether or not the Exchange side failed, because each side has
            ' its own Try.
            If _IsMSOLConnected = True Then
                If _MSolPSVariables.Count <> 0 Then
                    For Each varName In _MSolPSVariables
                        _MSOLClient.RemoveVariable(_MSOLSessionGuid, varName)
                    Next varName
                End If
                ' Closing the MSOL session here also discards the index tables, since they live
                ' only in that session.
                _MSOLClient.CloseMSOLPowershellSession(_MSOLSessionGuid)
                _MSOLClient.DisconnectFromProxy()

                _MSOLClient = Nothing
            End If
        Catch ex As Exception
        Finally
            ' The list is cleared even when variable removal failed partway, so a later collection
            ' starts with a fresh list.
            _MSolPSVariables.Clear()
            _IsMSOLConnected = False
            _MSOLSessionGuid = Nothing
            ' With the name cleared, MSOLUserCount would query an empty variable name. It stays
            ' guarded by the collection and connection flags.
            _MsolVarName = ""
        End Try
    End Sub

    ''' <summary>
    ''' The value sits in a single-quoted literal inside a double-quoted filter. Single-quote
    ''' escaping is applied first, then double-quoted escaping over the result.
    ''' </summary>
    Private Shared Function EscapeForDoubleQuotedFilter(Value As String) As String
        Return EscapeForDoubleQuotedString(Value.EscapePSSingleQuotes())
    End Function

    ''' <summary>
    ''' Puts PowerShell's escape character, a backtick, in front of each character that would end or
    ''' expand a double-quoted string. Every other character passes through unchanged.
    ''' </summary>
    Private Shared Function EscapeForDoubleQuotedString(Value As String) As String
        ' Capacity starts at the input length and grows as backticks are added.
        Dim SB As New System.Text.StringBuilder(Value.Length)
        For Each c As Char In Value
            Select Case c
                ' PowerShell treats the typographic double quotes U+201C, U+201D and U+201E like
                ' '"'. They are backtick-escaped along with backtick, '"' and '$'. Example: a$b"c
                ' becomes a`$b`"c.
                Case "`"c, """"c, "$"c, ChrW(&H201C), ChrW(&H201D), ChrW(&H201E)
                    SB.Append("`"c)
            End Select
            SB.Append(c)
        Next
        Return SB.ToString()
    End Function

    ''' <summary>
    ''' Opens the Exchange session in two steps: connect to the proxy, then sign in to Exchange
    ''' Online through it. Each step throws with the proxy's message on failure.
    ''' </summary>
    Private Sub DoExchConnect()
        _ExchClient = New Ellerix.Proxies.Powershell.ProxyClient(True)

        Dim Value As [Return]
        Value = _ExchClient.ConnectToProxy()
        ' The proxy handshake reports success as Accepted (202), not OK. Any other code throws the
        ' proxy's message.
        If Value.Code <> Net.HttpStatusCode.Accepted Then
            ' The proxy payload is converted to text, so the thrown message is whatever the proxy
            ' sent.
            Throw New Exception(CStr(Value.Value.Value))
        End If
        Dim Address As String = "outlook.office365.com"
        ' The EllerixO365Endpoint environment variable, when set and non-empty, replaces the
        ' default Exchange endpoint.
        If Not String.IsNullOrEmpty(Environ$("EllerixO365Endpoint")) Then
            Address = Environ$("EllerixO365Endpoint")
        End If
        ' Signs in with the stored credentials against the chosen endpoint, passing Nothing as the
        ' last argument.
        Value = _ExchClient.ConnectToOffice365ExchangePowershell(_UserName, _Password, Address, Nothing)

        If Value.Code <> Net.HttpStatusCode.OK Then
            Throw New Exception(CStr(Value.Value.Value))
        End If
        ' The flag is set only after the session id is stored. Every guarded method checks it.
        _ExchSessionGuid = Value.SessionID
        _IsExchConnected = True
    End Sub
    ''' <summary>
    ''' Uses the same two-step handshake as DoExchConnect, without an endpoint override. The
    ''' directory session it opens is where every cached table lives.
    ''' </summary>
    Private Sub DoMSOLConnect()
        _MSOLClient = New Ellerix.Proxies.Powershell.ProxyClient(True)

        Dim Value As [Return]
        Value = _MSOLClient.ConnectToProxy()
        If Value.Code <> Net.HttpStatusCode.Accepted Then
            ' The proxy handshake reports success as Accepted here as well, so OK would count as a
            ' failure.
            Throw New Exception(CStr(Value.Value.Value))
        End If
        Value = _MSOLClient.ConnectToMSOLPowershell(_UserName, _Password)

        ' A failed MSOL sign-in throws before the session id or connected flag is set.
        If Value.Code <> Net.HttpStatusCode.OK Then
            Throw New Exception(CStr(Value.Value.Value))
        End If

        ' The session id is stored before the flag is set, so any method that passes the guard
        ' already has a valid id.
        _MSOLSessionGuid = Value.SessionID
        _IsMSOLConnected = True
    End Sub
End Class
