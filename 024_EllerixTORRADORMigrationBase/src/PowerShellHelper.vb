#Region "Imports"

Imports System.Collections.ObjectModel
Imports System.DirectoryServices
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.Text
Imports System.Security
Imports System.Text.RegularExpressions

Imports Microsoft.Win32

Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports Powershell

#End Region

''' <summary>
''' Wraps one remote Exchange management PowerShell session and exposes mailbox, permission,
''' database, server and address-list cmdlets as ordinary .NET calls. The constructor only builds
''' the headless host and session object, and nothing reaches the server until Connect opens the
''' session against the stored server name with the stored credentials. Each operation first widens
''' the recipient scope to the whole forest when the UseAdServerSettingsEntireForest app setting is
''' true. It then runs a single cmdlet through RunScript, and most operations read
''' LastInvocationErrors and rethrow the first error unless its message matches a known harmless
''' case. All calls share the ps session, and Dispose disconnects and releases it.
''' </summary>
Public Class PowerShellHelper

    Implements IDisposable
    ''' <summary>
    ''' The single session behind every cmdlet call. LastInvocationErrors only describes the most
    ''' recent RunScript or CallScript on it, so each method checks it straight after its own
    ''' command and before issuing another.
    ''' </summary>
    Private ps As Powershell.EXoP.Powershell
    ''' <summary>
    ''' Built from the same credentials in the constructor and handed to the session object, which
    ''' runs without an interactive console.
    ''' </summary>
    Private WithEvents host As HeadlessPowershellHost

    Private psServer As String
    Private creds As System.Net.NetworkCredential

    ''' <summary>
    ''' The two literals are joined into one identifier when the field is initialised, and
    ''' JumpMailboxGUID returns it unchanged.
    ''' </summary>
    Private _EllerixSystemMailboxID As String = ("EllerixSystemMailbox" &
                                                  "{50726961-736f-6674-5379-7374656d4d42}")
    Private _EllerixSystemMailboxUPN As String = ("50726961-736f-6674-5379-7374656d4d42" &
                                                   "@Ellerix.example")

    ''' <summary>
    ''' Only prepares objects and opens no connection. The server name and credentials are kept so
    ''' Connect can use them later, and the session is created with SessionOptions.SkipChecks.
    ''' </summary>
    Public Sub New(ByVal powershellHostName As String,
                   ByVal Creds As System.Net.NetworkCredential)

        Me.host = New HeadlessPowershellHost(Creds)
        Me.ps = New Powershell.EXoP.Powershell(Me.host, Powershell.SessionOptions.SkipChecks)
        Me.psServer = powershellHostName
        Me.creds = Creds

    End Sub

    ''' <summary>
    ''' Must run before any other operation. The first attempt uses the session's default connection
    ''' settings, and any exception from it leads to a second attempt. If the second attempt also
    ''' fails, that exception reaches the caller.
    ''' </summary>
    Public Sub Connect()

        Try
            Me.ps.Connect(Me.creds, Me.psServer)
        Catch ex As Exception
            ' Fallback attempt with an explicit Kerberos authentication mechanism and the extra
            ' True flag, against the same server and credentials.
            Me.ps.Connect(Me.creds, Me.psServer, True, EXoP.AuthenticationMechanism.Kerberos)
        End Try

    End Sub

    ''' <summary>
    ''' Throws the first invocation error instead of returning a status, so a normal return means
    ''' Set-Mailbox reported no errors.
    ''' </summary>
    Public Sub ApplyMandatoryProperties(Identity As String)

        ' The setting is read again from configuration on every call. The scope change runs before
        ' the real command so that recipients outside the default scope can be resolved.
        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        ' The identity is bound as a session variable and referenced as $__identity__ in the
        ' script text, so the value is never parsed as part of the script.
        Me.ps.Variable("__identity__") = Identity
        Me.ps.RunScript("Set-Mailbox -Identity $__identity__ -ApplyMandatoryProperties")

        ' Only the first error is surfaced, and any further errors from the same invocation are
        ' dropped.
        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

    End Sub

    ''' <summary>
    ''' Passes the ParamArray as a string array to AccessRights. For example,
    ''' AddMailboxPermission(dn, trustee, False, inh, "FullAccess", "ReadPermission") grants both
    ''' rights in one call. The method either returns True or throws, and never returns False.
    ''' </summary>
    Public Function AddMailboxPermission(ByVal userDn As String,
                                         ByVal trustee As String,
                                         ByVal denySwitch As Boolean,
                                         ByVal inheritanceType As System.DirectoryServices.ActiveDirectorySecurityInheritance,
                                         ByVal ParamArray Permissions() As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Add-MailboxPermission",
                        New ValueTuple(Of String, Object)("Identity", userDn),
                        New ValueTuple(Of String, Object)("User", trustee),
                        New ValueTuple(Of String, Object)("AccessRights", Permissions),
                        New ValueTuple(Of String, Object)("InheritanceType", inheritanceType),
                        New ValueTuple(Of String, Object)("Deny", denySwitch))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same cmdlet as the ParamArray overload, but AccessRights is a raw integer left to the
    ''' cmdlet's parameter binding to convert. The argument order also differs: here the mask comes
    ''' before denySwitch.
    ''' </summary>
    Public Function AddMailboxPermission(ByVal userDn As String,
                                         ByVal trustee As String,
                                         ByVal permissionsAsMask As Integer,
                                         ByVal denySwitch As Boolean,
                                         ByVal inheritanceType As System.DirectoryServices.ActiveDirectorySecurityInheritance) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Add-MailboxPermission",
                        New ValueTuple(Of String, Object)("Identity", userDn),
                        New ValueTuple(Of String, Object)("User", trustee),
                        New ValueTuple(Of String, Object)("AccessRights", permissionsAsMask),
                        New ValueTuple(Of String, Object)("InheritanceType", inheritanceType),
                        New ValueTuple(Of String, Object)("Deny", denySwitch))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Passes the integer 0 as AutoReplyState and leaves its conversion to the cmdlet's binding.
    ''' The method returns True or throws the first invocation error.
    ''' </summary>
    Public Function DisableOOF(Identity As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Set-MailboxAutoReplyConfiguration",
                        New ValueTuple(Of String, Object)("Identity", Identity),
                        New ValueTuple(Of String, Object)("AutoReplyState", 0))
        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return True
    End Function

    ''' <summary>
    ''' With an empty or Nothing Identity the hashtable stays Nothing, so Get-MailboxDatabase runs
    ''' without an Identity filter. The raw PowerShell objects are then converted by
    ''' ReturnDataBaseValuesFromPSObject, which throws if nothing usable came back.
    ''' </summary>
    Public Function GetDatabases(Optional Identity As String = "") As List(Of EllerixADHelper.Ex2010Database)

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Dim oHashtable As Hashtable
        If Not (String.IsNullOrEmpty(Identity)) Then
            oHashtable = New Hashtable
            oHashtable("Identity") = Identity
        End If

        Dim oCollection As Collection(Of PSObject) = Me.ps.RunScript("Get-MailboxDatabase", oHashtable)
        Return Me.ReturnDataBaseValuesFromPSObject(CommandReturnObject:=oCollection)
    End Function
    ''' <summary>
    ''' Copies only the members whose value type name is String, Boolean, Guid, Int32, Int64 or
    ''' DateTime into a per-object dictionary and builds one Ex2010Database from it, so members of
    ''' any other type are silently skipped. PropertyCount counts every member examined, including
    ''' the skipped ones. For example, 2 objects with 40 members each and no matching types produce
    ''' the message "2 objects and 80 properties". A Nothing collection makes the For Each throw.
    ''' </summary>
    Private Function ReturnDataBaseValuesFromPSObject(ByVal CommandReturnObject As Collection(Of PSObject)) As List(Of EllerixADHelper.Ex2010Database)
        Try

            Dim oReturn As New List(Of EllerixADHelper.Ex2010Database)
            Dim PropertyCount As Integer = 0
            For Each item As PSObject In CommandReturnObject
                Dim PropertyDictionary As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
                For Each [property] As PSMemberInfo In item.Members
                    ' Matches on the type name reported for each member value, compared as the
                    ' full .NET type name string.
                    Select Case [property].TypeNameOfValue
                        Case GetType(String).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(Boolean).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(Guid).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(Int32).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(Int64).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(Date).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(System.Int32).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                        Case GetType(System.Int64).FullName
                            PropertyDictionary.Add(key:=[property].Name, value:=[property].Value)
                    End Select

                    PropertyCount += 1
                Next
                ' The dictionary is always created above, so only the key count matters here:
                ' objects with no member of a supported type are left out of the result.
                If (PropertyDictionary IsNot Nothing AndAlso
                    PropertyDictionary.Keys.Count <> 0) Then
                    Dim EllerixADHelperObject As New EllerixADHelper.Ex2010Database(PropertyDictionary)
                    oReturn.Add(item:=EllerixADHelperObject)
                End If
            Next

            ' An empty result is treated as a failure, so callers never receive an empty list from
            ' this method.
            If (oReturn.Count = 0) Then
                Throw New Exception(message:="The commandReturnObject contained " & CommandReturnObject.Count.ToString &
                                             " objects and " & PropertyCount.ToString &
                                             " properties, however, no data was available to return")
            End If

            Return oReturn

        Catch ex As Exception
            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Converts Get-ExchangeServer output into EX2010Server objects by reading each member by name
    ''' and casting it to Boolean or String. Unlike most methods here, a failure during conversion
    ''' makes the method return Nothing instead of throwing, so callers must check for Nothing.
    ''' </summary>
    Public Function GetServers() As List(Of EllerixADHelper.EX2010Server)

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Dim oReturn As List(Of EllerixADHelper.EX2010Server)
        Dim commandReturnObject As Collection(Of PSObject)
        Dim item As PSObject
        Dim retVal As EllerixADHelper.EX2010Server

        commandReturnObject = Me.ps.RunScript("Get-ExchangeServer")
        Try
            oReturn = New List(Of EllerixADHelper.EX2010Server)
            For Each item In commandReturnObject
                ' Objects that come back over the remote session carry the "Deserialized."
                ' type-name prefix. Output without this exact type name is ignored instead of
                ' being converted.
                If item.TypeNames.Contains(item:="Deserialized.Microsoft.Exchange.Data.Directory.Management.ExchangeServer") Then
                    retVal = New EllerixADHelper.EX2010Server
                    retVal.IsCASServer = CType(item.Members("IsClientAccessServer").Value,
                                               Boolean)
                    retVal.IsE14iorLaterServer = CType(item.Members("IsE14OrLater").Value,
                                                        Boolean)
                    retVal.IsHUBTransport = CType(item.Members("IsHubTransportServer").Value,
                                                  Boolean)
                    retVal.IsMailboxServer = CType(item.Members("IsMailboxServer").Value,
                                                   Boolean)
                    retVal.IsUMServer = CType(item.Members("IsUnifiedMessagingServer").Value,
                                              Boolean)

                    retVal.IsValid = CType(item.Members("IsValid").Value,
                                           Boolean)

                    retVal.LegDN = CType(item.Members("ExchangeLegacyDN").Value,
                                         String)
                    retVal.MemberofADDomain = CType(item.Members("Domain").Value,
                                                    String)
                    retVal.MemberofADSite = CType(item.Members("Site").Value,
                                                  String)
                    retVal.ServerEdititon = CType(item.Members("Edition").Value,
                                                  String)
                    retVal.ServerName = CType(item.Members("Identity").Value,
                                              String)
                    retVal.DN = CType(item.Members("DistinguishedName").Value,
                                      String)
                    retVal.FQDN = CType(item.Members("Fqdn").Value,
                                        String)
                    retVal.AdminDisplayVersion = CType(item.Members("AdminDisplayVersion").Value,
                                                       String)
                    oReturn.Add(item:=retVal)
                End If
            Next

        Catch ex As Exception
            ' Any exception while reading or casting members ends the method with Nothing. In that
            ' case the invocation-error check below is never reached.
            oReturn = Nothing
            Return oReturn
        End Try

        ' This check runs only after the whole collection has been converted, so a converted list
        ' can still be discarded in favour of the first invocation error.
        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return oReturn
    End Function


    ''' <summary>
    ''' Builds the Enable-Mailbox parameters for an existing directory user, either as a linked
    ''' mailbox or as a room, shared or equipment mailbox. When Enable-Mailbox reports no errors,
    ''' execution reaches the end of the function and it returns Nothing. A non-Nothing result only
    ''' comes from the recovery path, where the user turns out to be already mailbox-enabled on the
    ''' requested database.
    ''' </summary>
    Public Function MailboxEnableExistingADUser(ByVal MailboxType As MigrationOptions.MailboxCreateType,
                                                ByVal UserDN As String,
                                                ByVal DataBase As String,
                                                ByVal MailboxAlias As String,
                                                ByRef Errors As String,
                                                Optional LinkedMailbox As Boolean = False,
                                                Optional STrustee As String = "",
                                                Optional SourceEnviron As ADEnvironment = Nothing) As Object

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Dim PSHashTable As New Hashtable
        PSHashTable("Identity") = UserDN

        ' Only a leading "cn=" is removed, in any letter case. For example, "CN=MBX01" becomes
        ' "MBX01", while "CN=MBX01,CN=Databases" becomes "MBX01,CN=Databases".
        PSHashTable("Database") = Regex.Replace(input:=DataBase,
                                                pattern:="^cn=",
                                                replacement:="",
                                                options:=RegexOptions.IgnoreCase)

        ' Alias is added only when one is supplied; otherwise no Alias parameter is passed and the
        ' cmdlet's own default applies.
        If Not (String.IsNullOrEmpty(MailboxAlias)) Then
            Me.ps.Variable("__mailboxalias__") = MailboxAlias
            PSHashTable("Alias") = MailboxAlias
        End If

        ' All three conditions must hold for the linked branch. If any one is missing, the request
        ' falls through to the type switches below, even when LinkedMailbox is True.
        If ((LinkedMailbox) AndAlso
             Not (String.IsNullOrEmpty(STrustee)) AndAlso
             (SourceEnviron IsNot Nothing)) Then
            Dim credential As New System.Management.Automation.PSCredential(userName:=SourceEnviron.DomainController.Domain & "\" & SourceEnviron.DomainController.UserName,
                                                                            password:=New System.Net.NetworkCredential("", SourceEnviron.DomainController.Password).SecurePassword)

            PSHashTable("LinkedMasterAccount") = STrustee

            ' Optional per-domain override key named after the source naming context. When the key
            ' is absent, the variable is Nothing and the environment's domain controller name is
            ' used instead.
            Dim regAppSetting As RegistryKey = HelperClass.GetAppSettingContainerFromRegistry(
                "Control\LinkedMailboxOverrides\" & SourceEnviron.DomainController.DomainNamingContext,
                False,
                "")

            If (regAppSetting IsNot Nothing) Then
                ' If the key exists but has no LinkedDomainController value, GetValue falls back
                ' to the environment's domain controller name, so both paths always set this
                ' parameter.
                PSHashTable("LinkedDomainController") = regAppSetting.GetValue(
                    name:="LinkedDomainController",
                    defaultValue:=SourceEnviron.DomainController.DomainControllerName).ToString
            Else
                PSHashTable("LinkedDomainController") = SourceEnviron.DomainController.DomainControllerName
            End If

            ' The null-conditional reads yield Nothing when the key is absent. The key is closed
            ' only after both values have been read.
            Dim binSpecialLinkedCredential As Byte() = CType(regAppSetting?.GetValue(
                name:="LinkedCredentials",
                defaultValue:=Nothing),
                Byte())
            regAppSetting?.Close()
            If (binSpecialLinkedCredential IsNot Nothing) Then
                ' The stored bytes are decrypted with the DES provider. The resulting text must
                ' hold a user name and a password separated by a carriage return. If there is no
                ' carriage return, the split gives one element and the index (1) below throws.
                Dim linkedCredentialCipher As New Encryption.Symmetric(Encryption.Symmetric.Provider.DES, True)
                Dim specialLinkedCredentialsEncrypted As New Encryption.Data(binSpecialLinkedCredential)
                Dim SpecialLinkedCredentialsDecrypted As String() = linkedCredentialCipher.Decrypt(
                    specialLinkedCredentialsEncrypted,
                    New Encryption.Data("SpecificLinkedCredential" & ChrW(&HA0), False)).Text.Split(ControlChars.Cr)

                PSHashTable("LinkedCredential") = New PSCredential(userName:=SpecialLinkedCredentialsDecrypted(0),
                                                                   password:=New Net.NetworkCredential("",
                                                                                                       SpecialLinkedCredentialsDecrypted(1)).SecurePassword)
            Else
                PSHashTable("LinkedCredential") = credential
            End If
        Else
            ' Values other than Room, Share and Equipment add no type switch, so Enable-Mailbox
            ' creates its default mailbox type.
            Select Case MailboxType
                Case MigrationOptions.MailboxCreateType.Room
                    PSHashTable("Room") = True
                Case MigrationOptions.MailboxCreateType.Share
                    PSHashTable("Shared") = True
                Case MigrationOptions.MailboxCreateType.Equipment
                    PSHashTable("Equipment") = True
                Case Else
            End Select
        End If

        ' The cmdlet's output is not kept. Success or failure is decided only from
        ' LastInvocationErrors.
        Me.ps.RunScript("Enable-Mailbox", PSHashTable)

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            ' Handles an error stating that the recipient is already of some type. The user is
            ' read back with Get-Mailbox, and that mailbox is returned as a success only if it is
            ' mailbox-enabled and its Database starts with the requested name. For example, a
            ' request for "MBX01" and an existing "MBX01" returns the mailbox, whereas an existing
            ' "MBX02" rethrows the original enable error.
            If (Regex.IsMatch(Me.ps.LastInvocationErrors(Index:=0).Message,
                              "is of type [a-z]+. Please make sure that this recipient matches the required recipient type for this task.",
                              RegexOptions.IgnoreCase)) Then
                Dim enableError As Exception = Me.ps.LastInvocationErrors(Index:=0)
                Me.ps.Variable("__userDN__") = UserDN
                Dim MailboxVerification As System.Collections.ObjectModel.Collection(Of PSObject)
                MailboxVerification = Me.ps.RunScript("Get-Mailbox -Identity $__userDN__")

                ' The error count is used as a Boolean, so any nonzero count throws the
                ' Get-Mailbox error instead of the enable error.
                If (Me.ps.LastInvocationErrors.Count) Then
                    Throw Me.ps.LastInvocationErrors(Index:=0)
                Else
                    If ((MailboxVerification IsNot Nothing) AndAlso
                        (MailboxVerification.Count <> 0) AndAlso
                        (CType(MailboxVerification.Item(Index:=0).Members("IsMailboxEnabled").Value,
                              Boolean) = True) AndAlso
                        (MailboxVerification.Item(Index:=0).Members("Database").Value.ToString.StartsWith(CStr(PSHashTable("Database")), StringComparison.OrdinalIgnoreCase) = True)) Then
                        Return MailboxVerification.Item(Index:=0)
                    Else
                        Throw enableError
                    End If
                End If
            Else
                Throw Me.ps.LastInvocationErrors(Index:=0)
            End If
        End If

    End Function

    ''' <summary>
    ''' Confirm is set to False so the headless session never waits for a prompt. Errors saying the
    ''' user is not a mailbox or cannot be found count as success. This makes repeated removal, or
    ''' removal from a user without a mailbox, return True; any other error is thrown.
    ''' </summary>
    Public Function RemoveExchangeMailboxFromExistingADUser(ByVal UserDN As String) As Boolean

        '1. check to disable mailbox
        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Disable-Mailbox",
                        New ValueTuple(Of String, Object)("Identity", UserDN),
                        New ValueTuple(Of String, Object)("Confirm", False))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            If (Text.RegularExpressions.Regex.IsMatch(input:=Me.ps.LastInvocationErrors.Item(Index:=0).Message,
                                                      pattern:="isn't a|is not a|couldn't be found|could not be found",
                                                      options:=RegexOptions.IgnoreCase)) Then
                Return True
            Else
                Throw Me.ps.LastInvocationErrors.Item(Index:=0)
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Same tolerant handling as RemoveExchangeMailboxFromExistingADUser, but for Disable-MailUser:
    ''' a user that is not a mail user, or cannot be found, still yields True.
    ''' </summary>
    Public Function RemoveExchangeMailUserFromExistingADUser(ByVal UserDN As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Disable-MailUser",
                        New ValueTuple(Of String, Object)("Identity", UserDN),
                        New ValueTuple(Of String, Object)("Confirm", False))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            If (Text.RegularExpressions.Regex.IsMatch(input:=Me.ps.LastInvocationErrors.Item(Index:=0).Message,
                                                      pattern:="isn't a|is not a|couldn't be found|could not be found",
                                                      options:=RegexOptions.IgnoreCase)) Then
                Return True
            Else
                Throw Me.ps.LastInvocationErrors.Item(Index:=0)
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Grants FullAccess without passing InheritanceType, so the cmdlet's default inheritance
    ''' applies.
    ''' </summary>
    Public Function SetFullAccessMailboxPermission(ByVal userDn As String,
                                                   ByVal trusteeSID As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Add-MailboxPermission",
                        New ValueTuple(Of String, Object)("Identity", userDn),
                        New ValueTuple(Of String, Object)("User", trusteeSID),
                        New ValueTuple(Of String, Object)("AccessRights", "FullAccess"),
                        New ValueTuple(Of String, Object)("Deny", False))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If


        Return True
    End Function
    ''' <summary>
    ''' Writes Identity into the caller's dictionary before copying it, so the caller sees that key
    ''' added or overwritten after the call. A Nothing dictionary throws at that write. An error
    ''' saying the command completed but no settings were modified counts as success, so reapplying
    ''' unchanged values does not throw.
    ''' </summary>
    Public Function SetMailbox(Identity As String,
                               Data As Dictionary(Of String, Object)) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Data.Item("Identity") = Identity

        Dim PSData As New Hashtable(Data)
        Me.ps.RunScript("Set-Mailbox", PSData)

        If (Me.ps.LastInvocationErrors.Count <> 0) Then

            If (Text.RegularExpressions.Regex.IsMatch(input:=Me.ps.LastInvocationErrors.Item(Index:=0).Message,
                                                      pattern:="command completed successfully but no settings of",
                                                      options:=RegexOptions.IgnoreCase)) Then
                Return True
            Else
                Throw Me.ps.LastInvocationErrors.Item(Index:=0)
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sends only Identity and Owner to Add-MailboxPermission, with no AccessRights, and throws the
    ''' first invocation error if there is one.
    ''' </summary>
    Public Function SetMailboxOwnerPermission(ByVal userDn As String,
                                              ByVal trusteeSID As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Add-MailboxPermission",
                        New ValueTuple(Of String, Object)("Identity", userDn),
                        New ValueTuple(Of String, Object)("Owner", trusteeSID))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return True
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is Object and holds a boxed True after a call
    ''' without errors.
    ''' </summary>
    Public Function SetMailboxRegionalConfiguration(Identity As String,
                                                    LocalizeDefaultFolderName As Boolean,
                                                    Language As String,
                                                    DateFormat As String,
                                                    TimeFormat As String)

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Me.ps.RunScript("Set-MailboxRegionalConfiguration",
                        New ValueTuple(Of String, Object)("Identity", Identity),
                        New ValueTuple(Of String, Object)("LocalizeDefaultFolderName", LocalizeDefaultFolderName),
                        New ValueTuple(Of String, Object)("Language", Language),
                        New ValueTuple(Of String, Object)("DateFormat", DateFormat),
                        New ValueTuple(Of String, Object)("TimeFormat", TimeFormat))

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

        Return True
    End Function

    ''' <summary>
    ''' An optional domain controller name adds the DomainController parameter, which pins the
    ''' permission write to that server. With an empty name the cmdlet picks its own server.
    ''' </summary>
    Public Function SetMailboxRight_FullAccess(ByVal UserDN As String,
                                               ByVal STruste As String,
                                               Optional ByVal DC As String = "") As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Dim PSHashTable As New Hashtable
        PSHashTable("Identity") = UserDN
        PSHashTable("User") = STruste
        PSHashTable("AccessRights") = "FullAccess"

        If Not (String.IsNullOrEmpty(DC)) Then
            PSHashTable("DomainController") = DC
        End If

        Me.ps.RunScript("Add-MailboxPermission", PSHashTable)
        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads the global address lists and updates only the first one, and only if its type names
    ''' include the deserialized GlobalAddressList name in any letter case. That PSObject itself is
    ''' passed as Identity. The method returns False when no list comes back or the first object has
    ''' another type, and returns True after a successful update.
    ''' </summary>
    Public Function UpdateGal(ByVal DomainToExecute As ADEnvironment,
                              ByRef Errors As String) As Boolean

        If (HelperClass.ObtainAppSetting("UseAdServerSettingsEntireForest") = True) Then
            Me.SetRecipeintScopeViewEntireForest()
        End If

        Dim oCollection As Collection(Of PSObject) = Me.ps.RunScript("Get-GlobalAddressList")

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        Else
            If ((oCollection.Count <> 0) AndAlso
                (oCollection.Item(Index:=0).TypeNames.Any(Function(typeName) typeName.Equals(value:="DESERIALIZED.MICROSOFT.EXCHANGE.DATA.DIRECTORY.MANAGEMENT.GLOBALADDRESSLIST",
                                                                                             comparisonType:=StringComparison.OrdinalIgnoreCase)))) Then
                Me.ps.RunScript("Update-GlobalAddressList",
                                New ValueTuple(Of String, Object)("Identity", oCollection.Item(Index:=0)))
                If (Me.ps.LastInvocationErrors.Count <> 0) Then
                    Throw Me.ps.LastInvocationErrors.Item(Index:=0)
                Else
                    Return True
                End If
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Exposes the session's connection state, so callers can tell whether Connect has opened it.
    ''' </summary>
    Public ReadOnly Property Runstate As Runspaces.RunspaceState
        Get
            Return Me.ps.ConnectionState
        End Get
    End Property
    ''' <summary>
    ''' Returns the full combined identifier, name prefix included, not a bare GUID.
    ''' </summary>
    Public ReadOnly Property JumpMailboxGUID As String
        Get
            Return Me._EllerixSystemMailboxID
        End Get
    End Property

    ''' <summary>
    ''' Public, so callers can widen the scope themselves. The other operations call it whenever the
    ''' app setting is true. It goes through CallScript instead of RunScript and throws the first
    ''' invocation error.
    ''' </summary>
    Public Sub SetRecipeintScopeViewEntireForest()

        ps.CallScript("Set-AdServerSettings -ViewEntireForest $true")

        If (Me.ps.LastInvocationErrors.Count <> 0) Then
            Throw Me.ps.LastInvocationErrors.Item(Index:=0)
        End If

    End Sub

#Region "IDisposable Support"
    ''' <summary>
    ''' Set once cleanup has run, so repeated Dispose calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    ' Any Disconnect failure, for example on a session that never connected, is
                    ' swallowed so that the session object is still disposed.
                    Me.ps.Disconnect()
                Catch ex As Exception

                End Try
                Me.ps.Dispose()
            End If

            Me.disposedValue = True
        End If
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' The object has already been cleaned up, so the runtime is told not to run a finalizer
        ' for it.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
