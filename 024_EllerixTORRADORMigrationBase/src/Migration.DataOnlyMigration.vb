' Runs one mailbox through a data-only migration, first forcing the delegate, send-on-behalf,
' mailbox-access and send-as options off so that only mailbox content is handled. It then checks,
' in order, the source and target directory accounts, the Office 365 users and mailboxes, and the
' mail stores; a failed check either jumps to the Home label carrying that step's RunState or
' returns at once. An optional PreMailboxStart script runs next and can cancel the mailbox. For an
' Office 365 source, this method then grants FullAccess once, records the grant in a .dat property
' file beside the package, and waits for it to settle. The data is then copied through MAPI and an
' optional PostMailboxEnd script runs. With the background migrator, a DATAONLYBACKFILLREADY flag
' in the same .dat file splits the work into a first pass that marks the selection ready for
' backfill and a later pass that marks it complete.
Option Explicit On
Option Infer Off

Imports System.DirectoryServices
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports System.Runtime.InteropServices
Imports Ellerix.TORRADORCommon.SharedLib
Imports Ellerix.TORRADORExchange2003Mgmt
Imports Ellerix.Modioti
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.CommonClasses.Common
Imports Ellerix.CommonClasses.Exchange.Migration
Imports Ellerix.CommonClasses.LDAP
Imports PowershellScriptExcecutor



Partial Public Class Migration
    Implements IDisposable


#Region " Supporting methods used by Migration Options"

    ''' <summary>
    ''' Returns RunState.OK when every step passes, and otherwise the state of the first step that
    ''' fails, either through Home or through an early Return. sMbx and tMbx are passed ByRef
    ''' straight into DoMigration_DoMAPI, so the caller sees whatever that call assigns to them.
    ''' </summary>
    Private Function DoMigration_DataOnly(ByVal Selection As MigrationSelection, ByRef sMbx As Mailbox, ByRef tMbx As Mailbox, Optional ByVal RestartingMapi As Boolean = False) As RunState

        ' These four options are written on the package's shared settings object, not on a copy,
        ' so they are still False on that object after this method returns.
        _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateAndTranslateMailboxDelegates = False
        _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights = False
        _MigrationPackage.UISettings.UIMigrationOptions.MigrateMailboxAccessRights = False
        _MigrationPackage.UISettings.UIMigrationOptions.MigrateSendAsPermissions = False

        ' result changes from OK only when a step fails or the pre-mailbox script throws, so the
        ' first backfill pass, which jumps to Home on success, still returns OK.
        Dim result As RunState = RunState.OK
        Dim retstate As RunState
        ' Failed is given to each step helper and tested right after the call; every True leads at
        ' once to Home or a Return, so it never carries over into a later step.
        Dim Failed As Boolean


        DOLogMigrationType(Selection)

        ' This stays Nothing for an Office 365 source because the mailstore check below is
        ' skipped, and DoMigration_DoMAPI then receives Nothing for it.
        Dim ExMailStoreSource As ExStoreDB = Nothing    'Exchange 2000 Mailstore Object
        '2003 and 2007 does not require these additional calls

        '+++++++++++++++++++ SOURCE AD ACCOUNT +++++++++++++++++++++++++++
        'Source Directory Entry does not require migration until cutover during backfill but determine existence here to ensure we get enough data to be consistent throughout the migration steps.

        If _MigrationPackage.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.Exchange2016 Then
            ' The source directory lookup is skipped when SourceExchangeVersion is Exchange2016;
            ' the script variables below read Office 365 user data instead of directory properties
            ' for that same version.
            retstate = DoMigration_GetSourceADAccount(Selection, Failed)
            ' On failure the helper's own RunState becomes the method's result.
            If Failed Then
                result = retstate
                GoTo Home
            End If
        End If


        '+++++++++++++++++++ TARGET AD ACCOUNT +++++++++++++++++++++++++++

        If _MigrationPackage.MigrationType.TargetExchangeVersion <> MigrationType.ExchangeVersion.Exchange2016 Then
            ' Mirrors the source check: the target directory lookup is skipped when
            ' TargetExchangeVersion is Exchange2016.
            retstate = DoMigration_GetTargetADAccount(Selection, Failed)
            If Failed Then
                result = retstate
                GoTo Home
            End If
        End If

        '++++++++++++++++++++++++ Exchange On-Line PowershellProxy Setup ++++++++++++
        If MigrationPackage.IsOffice365BasedTarget OrElse MigrationPackage.IsOffice365BasedSource Then
            ' The proxy is created whenever either side is Office 365, and every later Office 365
            ' call in this method goes through it. A constructor failure returns
            ' RemotePowerShellNotReady directly without reaching Home.
            Try
                Ellerix365Proxy = New MSOL.PowershellProxyInstance
            Catch ex As Exception
                ErrorEvent(Selection, "Could not launch the executable PowershellProxy.exe.", ex, True)
                Failed = True
                Return RunState.RemotePowerShellNotReady
            End Try
        End If
        '++++++++++++++++++++++++ Exchange On-Line Mailbox Test ++++++++++++
        '+++++++++++++++++++ LOOK UP SOURCE OFFICE 365 MAILBOX STATUS +++++++++++++++++++++++++++
        retstate = DoOffice365MSOLUserTest_Source(Selection, False, Failed, False)
        ' Called for every migration type; only the Failed flag decides whether processing
        ' continues.
        If Failed Then result = retstate : GoTo Home

        '+++++++++++++++++++ LOOK UP TARGET OFFICE 365 MAILBOX STATUS +++++++++++++++++++++++++++
        retstate = DoOffice365MSOLUserTest_Target(Selection, False, Failed, False)
        If Failed Then result = retstate : GoTo Home

        'If we havent already done so, query office 365 here for the mailbox information that will give a readyness status also.
        If MigrationPackage.IsOffice365BasedTarget Then
            ' The mailbox details are fetched once and cached under MsolUserMailboxData, so a
            ' later pass that finds the key skips the remote call. Any exception in this block is
            ' reported and ends the method with RunState.Failed.
            Try
                StatusEvent(Selection, "Collecting Office 365 mailbox details.", True, 200, Nothing)
                If Not Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserMailboxData") Then
                    Dim mailboxidentity As New Dictionary(Of String, String)

                    ' Reads the MsolUserData entry left by the earlier target user test. Its ID
                    ' serves both as the mailbox Identity and, below, as the value parsed into a
                    ' Guid.
                    Dim targetOffice365User As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                    mailboxidentity.Add("Identity", targetOffice365User.ID)
                    Selection.TargetRecipient.AdditionalProperties.Add("MsolUserMailboxData", Ellerix365Proxy.GetMailbox(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password, mailboxidentity))
                    If Not Selection.TargetRecipient.AdditionalProperties.ContainsKey("GUIDasGUID") Then
                        ' New Guid throws a FormatException when the ID is not in GUID form, which
                        ' the Catch below reports. The key is added only when absent because Add
                        ' throws on an existing key.
                        Selection.TargetRecipient.AdditionalProperties.Add("GUIDasGUID", New Guid(targetOffice365User.ID))
                    End If
                End If
            Catch ex As Exception
                ErrorEvent(Selection, "Error collecting Office 365 mailbox details from the cloud.", ex, True)
                Return RunState.Failed
            End Try
        End If

        '+++++++++++++++++++ SOURCE MAILSTORE object CHECK +++++++++++++++++++++++++++
        If MigrationPackage.IsOffice365BasedSource = False Then
            ' An Office 365 source has no on-premises store to check, so ExMailStoreSource stays
            ' Nothing.
            retstate = DoMigration_CheckSourceMailstore(Selection, ExMailStoreSource, Failed)
            If Failed Then result = retstate : GoTo Home
        End If

        '+++++++++++++++++++ TARGET MAILSTORE  object CHECK +++++++++++++++++++++++++++
        Dim ExMailStoreTarget As ExStoreDB = Nothing    'Exchange 2000 Mailstore Object
        'Also dont check target mailbox if in an Office 365 scenario.
        If MigrationPackage.IsOffice365BasedTarget = False Then
            ' In either branch ExMailStoreTarget is filled by the check that runs, and the same
            ' Failed test follows both.
            If _MigrationPackage.MigrationType.IntraOrgMigration AndAlso IntraOrgMailboxGUIDsFlipped Then
                'This step skips mailbox processing on the target managed store (aka target processing) when it has been flipped to the original source location 
                '(The GUIDs are switched back to the original locations in "DoMatchingMailstoresForIntraOrgSwitch")
                retstate = DoMigration_CheckSourceMailstore(Selection, ExMailStoreTarget, Failed)
            Else
                retstate = DoMigration_CheckTargetMailstore(Selection, ExMailStoreTarget, Failed)
            End If
            If Failed Then result = retstate : GoTo Home
        End If
#Region " Data Only Backfill prep"
        Dim PtyFullyMigrated As Boolean = False
        ' No RunState or Failed flag is taken from DoCheckBackFill, so this step cannot end the
        ' migration early here.
        DoCheckBackFill(Selection, PtyFullyMigrated)
#End Region
#Region " PRE MP Script"

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Script Execution : PreMailboxStart
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Not (ScriptEngine Is Nothing) Then
            ' The script is looked up by its event name. When no script is configured, or its
            ' event is disabled, the whole block is skipped and no variables are touched.
            Dim UseThisScript As PowerShellScriptVariable = ScriptEngine.Script("PreMailboxStart")
            If Not UseThisScript Is Nothing Then
                If UseThisScript.EventEnabled Then
                    StatusEvent(Selection, UseThisScript.EventName & ": Executing configured script...", True, 34455, Nothing)

                    ' Only variables that are user-defined or read-only are filled. Names are
                    ' lowercased before matching, so a script variable named SrcMbxInfo still hits
                    ' the srcmbxinfo case, and names with no case keep their own value.
                    For Each i As ScriptVariable In UseThisScript.AppVariables.Where(Function(v) v.IsUDefined Or v.CanSet = False)
                        Select Case i.Name.ToLower
                            Case "srcmbxinfo"
                                ' The OrdinalIgnoreCase comparer lets the script read a key in any
                                ' casing; displayname and DisplayName reach the same entry.
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                ' With an Exchange2016 source only four Office 365 fields are
                                ' provided. When SourceMSOLUser is Nothing, the empty table is
                                ' still assigned, so the script always gets a Hashtable.
                                If MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    If Selection.SourceRecipient.SourceMSOLUser IsNot Nothing Then
                                        Dim sourceO365 As MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                        myUserProps("DisplayName") = sourceO365.DisplayName
                                        myUserProps("ObjectID") = sourceO365.ID
                                        myUserProps("UserPrincipalName") = sourceO365.UserPrincipalName
                                        ' Multiple proxy addresses become one string, for example
                                        ' the values first and second become "first; second".
                                        myUserProps("ProxyAddresses") = String.Join("; ", sourceO365.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    myUserProps("DisplayName") = Selection.SourceRecipient.DisplayName
                                    ' These directory values use vbCr as the third argument, while
                                    ' proxyAddresses in the target table passes "; ".
                                    myUserProps("DistinguishedName") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    myUserProps("MailNickName") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    myUserProps("legacyExchangeDN") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    myUserProps("mail") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)

                                End If
                                i.Value = myUserProps

                            Case "dstmbxinfo"
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    ' The Office 365 fields are added only when MsolUserData
                                    ' exists; otherwise the script receives an empty table.
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim targetO365 As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                                        myUserProps("DisplayName") = targetO365.DisplayName
                                        myUserProps("ObjectID") = targetO365.ID
                                        myUserProps("UserPrincipalName") = targetO365.UserPrincipalName
                                        myUserProps("ProxyAddresses") = String.Join("; ", targetO365.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    ' The target table uses TargetDisplayName and, unlike the
                                    ' source table, also carries ProxyAddresses and ObjectGuid.
                                    myUserProps("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                    myUserProps("DistinguishedName") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    myUserProps("MailNickName") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    myUserProps("legacyExchangeDN") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    myUserProps("ProxyAddresses") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                    ' New Guid(Byte()) needs exactly 16 bytes and throws
                                    ' otherwise. Variable filling sits outside the Try around Run,
                                    ' so exceptions here propagate out of the method instead of
                                    ' reaching Home.
                                    myUserProps("ObjectGuid") = New Guid(Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                    myUserProps("mail") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                End If
                                i.Value = myUserProps

                            Case "srcuserprops"
                                'Note in V4 we are introducing the creation of a Hashtable of common user propeties
                                '   instead of passing the entire DirectoyEntry.  Current script may still use the Full Directory entry
                                '  and will contiune to be populated directly from the LDAP Dir entry object.
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                ' GetFields returns only public instance fields, so each MsolUser
                                ' field appears under its field name, and MsolUser properties are
                                ' not copied.
                                If Selection.SourceRecipient.IsSourceOffice365based Then
                                    Dim sourceO365 As MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                    For Each f As Reflection.FieldInfo In sourceO365.GetType.GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                                        Dim candidate As Object = f.GetValue(Selection.SourceRecipient.SourceMSOLUser)
                                        myUserProps(f.Name) = candidate
                                    Next
                                Else

                                    ' Every property loaded on the source directory entry is
                                    ' walked, and each one becomes a table entry keyed by its
                                    ' attribute name.
                                    Dim SrcDirEnum As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                    Dim srcprop As PropertyValueCollection

                                    While SrcDirEnum.MoveNext
                                        srcprop = SrcDirEnum.Current
                                        ' A PropertyValueCollection's Value is Nothing when empty
                                        ' and an Object() array when it holds several values. Both
                                        ' fail these type tests, so empty and multi-valued
                                        ' attributes are left out, and so are values of any other
                                        ' type.
                                        If TypeOf (srcprop.Value) Is String OrElse TypeOf (srcprop.Value) Is Integer OrElse TypeOf (srcprop.Value) Is Byte() OrElse TypeOf (srcprop.Value) Is DateTime OrElse TypeOf (srcprop.Value) Is Long OrElse TypeOf (srcprop.Value) Is Byte Then
                                            myUserProps(srcprop.PropertyName) = srcprop.Value

                                        End If

                                    End While
                                End If
                                ' This table is built even when the script also asks for the full
                                ' directory entry through srcdirentry.
                                i.Value = myUserProps


                            Case "dstuserprops"
                                'Note in V4 we are introducing the creation of a Hashtable of common user propeties
                                '   instead of passing the entire DirectoyEntry.  Current script may still use the Full Directory entry
                                '  and will contiune to be populated directly from the LDAP Dir entry object.
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                ' The target side uses IsOffice365Based, the source side
                                ' IsSourceOffice365based; without MsolUserData the table stays
                                ' empty.
                                If Selection.TargetRecipient.IsOffice365Based Then
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim targetO365 As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                                        For Each f As Reflection.FieldInfo In targetO365.GetType.GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                                            Dim candidate As Object = f.GetValue(targetO365)
                                            myUserProps(f.Name) = candidate
                                        Next
                                    End If
                                Else
                                    ' The same type filter applies to the target directory entry,
                                    ' so multi-valued attributes such as proxyAddresses do not
                                    ' appear in this table.
                                    Dim DstDirEnum As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                    Dim dstprop As PropertyValueCollection

                                    While DstDirEnum.MoveNext
                                        dstprop = DstDirEnum.Current
                                        If TypeOf (dstprop.Value) Is String OrElse TypeOf (dstprop.Value) Is Integer OrElse TypeOf (dstprop.Value) Is Byte() OrElse TypeOf (dstprop.Value) Is DateTime OrElse TypeOf (dstprop.Value) Is Long OrElse TypeOf (dstprop.Value) Is Byte Then
                                            myUserProps(dstprop.PropertyName) = dstprop.Value

                                        End If

                                    End While
                                End If
                                i.Value = myUserProps

                            Case "srcdirentry"
                                If Not Selection.SourceRecipient.IsSourceOffice365based Then
                                    ' The script gets a clone of the directory entry rather than
                                    ' the one the migration keeps using. For an Office 365 source
                                    ' the variable is left unset.
                                    i.Value = LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                End If
                            Case "dstdirentry"
                                If Not Selection.TargetRecipient.IsOffice365Based Then
                                    i.Value = LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                                End If
                            Case "srco365exo"
                                ' The two source connection variables are filled only for an
                                ' Office 365 source, and the two target ones only when
                                ' TargetExchangeVersion is Exchange2016. Each one opens a session
                                ' with the listed account before its runner is handed to the
                                ' script.
                                If MigrationPackage.IsOffice365BasedSource Then
                                    Ellerix365Proxy.ConnectO365Powershell(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password)
                                    ' ExchSessionID is read only after the connect call, and the
                                    ' runner is built from that ID and the proxy's client.
                                    i.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "srco365mso"
                                If MigrationPackage.IsOffice365BasedSource Then
                                    Ellerix365Proxy.ConnectMSOLPowershell(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password)
                                    i.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "dsto365exo"
                                ' Each declared session variable triggers its own connect call on
                                ' the shared proxy, so declaring several opens several sessions in
                                ' turn.
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    Ellerix365Proxy.ConnectO365Powershell(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                                    i.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "dsto365mso"
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    Ellerix365Proxy.ConnectMSOLPowershell(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                                    i.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                End If

                            Case "mbxstate"
                                ' Only DataOnlyBackFillReady, the state the background-migrator
                                ' branch at the end of this method assigns, gives "Backfill".
                                ' Every other state, including the first pass, gives "Cutover".
                                If Selection.MigratedState.CurrentState = MigrationState.DataOnlyBackFillReady Then
                                    i.Value = "Backfill"
                                Else
                                    i.Value = "Cutover"
                                End If

                            Case "isdryrun"
                                ' The script receives the package's dry-run flag so that it can
                                ' skip its own changes.
                                i.Value = _MigrationPackage.IsDryRunMode

                        End Select
                    Next
                    Try
                        ' A script exception is reported, sets result to Failed and jumps to Home,
                        ' which skips the MAPI copy and the post-mailbox script.
                        UseThisScript.Run()
                    Catch exScript As Exception
                        ErrorEvent(Selection, "Error during script execution:" & vbCrLf & exScript.Message, exScript, True)
                        result = RunState.Failed
                        GoTo Home
                    End Try

                    ' Only user-defined variables are read back. cancelMigration stops the mailbox
                    ' only when it holds a Boolean True, so a string "True" does not cancel; the
                    ' method then returns CanceledByScript directly.
                    For Each i As ScriptVariable In UseThisScript.AppVariables.Where(Function(v) v.IsUDefined)
                        If i.Name.Equals("cancelMigration", StringComparison.OrdinalIgnoreCase) AndAlso TypeOf i.Value Is Boolean AndAlso CBool(i.Value) Then
                            Return RunState.CanceledByScript
                        End If
                    Next

                End If

            End If
        End If
#End Region

        ' Prepares an Office 365 source: it confirms the mailbox exists and is provisioned, caches
        ' its details and grants FullAccess before any data is copied.
        If MigrationPackage.IsOffice365BasedSource Then
            Dim filterparams As New Dictionary(Of String, String)
            Dim sourceOffice365User As MSOL.MsolUser = Selection.SourceRecipient.AdditionalProperties.Item("MsolUserData")
            ' Single quotes in the ID are doubled so that the value stays inside the quoted filter
            ' literal; an ID of a'b becomes 'a''b'. A Nothing ID becomes an empty string here.
            filterparams.Add("Filter", "externaldirectoryobjectid -eq '" & If(sourceOffice365User.ID, String.Empty).Replace("'", "''") & "'")
            Try
                StatusEvent(Selection, "Testing if source Mailbox (ObjectID=" & sourceOffice365User.ID & ") has been provisioned in Exchange On-line.", True, 4523, Nothing)
                Dim sourceMailbox As MSOL.Office365Mailbox = Nothing
                Try
                    ' A failure of this lookup returns RunState.Failed. Other exceptions inside
                    ' the outer Try are reported as status and return TargetMailboxNotReady
                    ' instead.
                    sourceMailbox = Ellerix365Proxy.GetMailbox(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password, filterparams)
                Catch ex As Exception
                    ErrorEvent(Selection, "Error checking if the source Office 365 mailbox is ready for further processing. The Error was: " & ex.Message.ToString(), ex, True)
                    Failed = True
                    Return RunState.Failed
                End Try
                If sourceMailbox IsNot Nothing Then
                    ' The indexer overwrites any earlier entry, so repeated passes do not throw as
                    ' Add would.
                    Selection.SourceRecipient.AdditionalProperties("MsolUserMailboxData") = sourceMailbox
                    ' In Visual Basic, Nothing compares equal to String.Empty, so a missing
                    ' LegacyExchangeDN also counts as not provisioned and returns
                    ' TargetMailboxNotReady.
                    If sourceMailbox.LegacyExchangeDN = String.Empty Then
                        StatusEvent(Selection, "The source Office 365 mailbox is not yet ready (missing LegacyExchangeDN) for further processing. Often this is a indicator that the mailbox has not been provisioned yet in the cloud.", True, 3235, Nothing)
                        Failed = True
                        Return RunState.TargetMailboxNotReady
                    Else
                        Selection.SourceRecipient.LegacyExchangeDN = sourceMailbox.LegacyExchangeDN
                    End If
                    ' The same ID is parsed into a Guid, stored under GUIDasGUID in the same way
                    ' as for the target.
                    Dim GuidAsGuid As New Guid(sourceOffice365User.ID)
                    Selection.SourceRecipient.AdditionalProperties("GUIDasGUID") = GuidAsGuid

                    ' The property file sits beside the package with the extension changed, so
                    ' Pkg.xyz maps to Pkg.dat, the same file the background-migrator branch uses.
                    Using propFile As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        ' Loading before any HasProp or SetProp call lets this pass see the grant
                        ' flag and timestamp written by an earlier pass.
                        propFile.GetDatafromFile(False)
                        ' The source server and database are rewritten on every pass from the
                        ' mailbox just fetched.
                        propFile.SetProp("SourceExchServer", sourceMailbox.ServerName)
                        propFile.SetProp("SourceMailboxStore", sourceMailbox.Database)
                        propFile.WriteDataToFIle()

                        ' FullAccess is granted once per property file. The flag and timestamp are
                        ' saved right after the grant, so later passes take the Else branch and at
                        ' most wait.
                        If Not propFile.HasProp("SourceOffice365FullAccessGranted") Then
                            Try
                                StatusEvent(Selection, "Granting FullAccess permission to the source Office 365 mailbox to the Ellerix Security Group in preparation for data migration.", True, 4677, Nothing)
                                ' The grant targets the mailbox by its Guid and names the
                                ' configured Office 365 security group by the group's Guid.
                                Ellerix365Proxy.AddFullAccessMailboxPermission(
                                                        MigrationPackage.SourceOffice365Info.Office365UserName,
                                                        MigrationPackage.SourceOffice365Info.Office365Password,
                                                        sourceMailbox.Guid.ToString,
                                                        MigrationPackage.SourceOffice365Info.Office365SecurityGroup.Group.Guid.ToString)
                                ' Saving these values right after a successful grant keeps a later
                                ' retry from granting FullAccess a second time.
                                propFile.SetProp("SourceOffice365FullAccessGranted", True)
                                propFile.SetProp("SourceOffice365FullAccessGrantedDateTime", DateTime.Now)
                                propFile.WriteDataToFIle()
                                StatusEvent(Selection, "The Ellerix Security Group has just be granted FullAccess permissions to the source Office 365 mailbox and will be returned to the queue for further processing. No user interaction is required.", True, 3235, Nothing)
                                ' After the grant, a non-Office 365 target ends this pass with
                                ' TargetMailboxNotReady, while an Office 365 target continues in
                                ' the same pass without the delay below.
                                If MigrationPackage.IsOffice365BasedTarget = False Then
                                    'Hack: Just setting back time so the RetryOnError processing will kick on in a Office365 Target scenario 
                                    Failed = True
                                    Return RunState.TargetMailboxNotReady
                                End If
                            Catch ex As Exception
                                ErrorEvent(Selection, "Error setting FullAccess permissions to the source mailbox object.", ex, True)
                                Failed = True
                                Return RunState.Failed
                            End Try
                        Else
                            ' When the grant is under 1.5 minutes old, the remaining time is
                            ' slept. For a grant made 40 seconds ago, the wait is 90000 - 40000 =
                            ' 50000 milliseconds. A grant that is 1.5 minutes old or older causes
                            ' no wait.
                            If propFile.HasProp("SourceOffice365FullAccessGrantedDateTime") _
                                        AndAlso (DateTime.Now.Subtract(propFile.GetProp("SourceOffice365FullAccessGrantedDateTime")).TotalMinutes < 1.5) Then
                                Dim waitDuration As Double = TimeSpan.FromMinutes(1.5).TotalMilliseconds - DateTime.Now.Subtract(propFile.GetProp("SourceOffice365FullAccessGrantedDateTime")).TotalMilliseconds
                                StatusEvent(Selection, "The source Office 365 mailbox is not yet ready for further processing after granting FullAccess permissions. Waiting " & waitDuration.ToString & " milliseconds for the permission to take effect in the cloud.", True, 3235, Nothing)
                                Threading.Thread.Sleep(waitDuration)
                            End If
                        End If


                    End Using
                Else
                    ' No mailbox matched the filter, so the source is treated as not yet
                    ' provisioned.
                    StatusEvent(Selection, "The source Office 365 mailbox is not yet ready for further processing. Often this is a indicator that the mailbox has not been provisioned yet in the cloud.", True, 3235, Nothing)
                    Failed = True
                    Return RunState.TargetMailboxNotReady
                End If
            Catch ex As Exception
                StatusEvent(Selection, "An error occurred when trying to query Exchange On-line for the source mailbox." & vbCrLf & ex.ToString, True, 3235, Nothing)
                Failed = True
                Return RunState.TargetMailboxNotReady
            End Try
        End If

        '+++++++++++++++++++ TARGET Office 365 MAILBOX PROVISIONING TEST +++++++++++++++++++++++++++
        retstate = DoMailboxReadyTests(Selection, False, Failed)
        ' The target mailbox must pass these readiness tests before any data is copied.
        If Failed Then result = retstate : GoTo Home

        '&&&&&&&&&&&&&&&&&&   Do migration here using MAPI Logic &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
        retstate = DoMigration_DoMAPI(Selection, sMbx, tMbx, ExMailStoreSource, ExMailStoreTarget, Failed)
        ' Either store object may be Nothing when its side is Office 365, because the matching
        ' mailstore check was skipped.
        If Failed Then result = retstate : GoTo Home

#Region " POST MP Script"

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Script Execution : PostmailboxEnd
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Not (ScriptEngine Is Nothing) Then
            ' Fills the same variable names as the pre-mailbox script but runs after the MAPI
            ' copy.
            Dim UseThisScript As PowerShellScriptVariable = ScriptEngine.Script("PostMailboxEnd")
            If Not UseThisScript Is Nothing Then
                If UseThisScript.EventEnabled Then
                    StatusEvent(Selection, UseThisScript.EventName & ": Executing configured script...", True, 34455, Nothing)

                    ' Selection and case matching follow the same rules as before the copy, so
                    ' scripts can use the same variable names at both events.
                    For Each i As ScriptVariable In UseThisScript.AppVariables.Where(Function(v) v.IsUDefined Or v.CanSet = False)
                        Select Case i.Name.ToLower
                            ' Built exactly like the pre-mailbox srcmbxinfo table.
                            Case "srcmbxinfo"
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                If MigrationPackage.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    If Selection.SourceRecipient.SourceMSOLUser IsNot Nothing Then
                                        Dim sourceO365 As MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                        myUserProps("DisplayName") = sourceO365.DisplayName
                                        myUserProps("ObjectID") = sourceO365.ID
                                        myUserProps("UserPrincipalName") = sourceO365.UserPrincipalName
                                        myUserProps("ProxyAddresses") = String.Join("; ", sourceO365.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    myUserProps("DisplayName") = Selection.SourceRecipient.DisplayName
                                    myUserProps("DistinguishedName") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    myUserProps("MailNickName") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    myUserProps("legacyExchangeDN") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    myUserProps("mail") = Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
                                End If
                                i.Value = myUserProps

                            Case "dstmbxinfo"
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim targetO365 As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                                        myUserProps("DisplayName") = targetO365.DisplayName
                                        myUserProps("ObjectID") = targetO365.ID
                                        myUserProps("UserPrincipalName") = targetO365.UserPrincipalName
                                        myUserProps("ProxyAddresses") = String.Join("; ", targetO365.ProxyAddresses.ToArray)
                                    End If
                                Else
                                    myUserProps("DisplayName") = Selection.TargetRecipient.TargetDisplayName
                                    myUserProps("DistinguishedName") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "distinguishedName", vbCr)
                                    myUserProps("MailNickName") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mailNickName", vbCr)
                                    myUserProps("legacyExchangeDN") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "legacyExchangeDN", vbCr)
                                    myUserProps("ProxyAddresses") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "proxyAddresses", "; ")
                                    ' An objectGuid that is not 16 bytes throws here, outside the
                                    ' Try around Run, and leaves the method.
                                    myUserProps("ObjectGuid") = New Guid(Common.GetBinaryProp(Selection.TargetRecipient.CurrentDirectoryObject, "objectGuid", True))
                                    myUserProps("mail") = Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
                                End If
                                i.Value = myUserProps

                            Case "srcuserprops"
                                'Note in V4 we are introducing the creation of a Hashtable of common user propeties
                                '   instead of passing the entire DirectoyEntry.  Current script may still use the Full Directory entry
                                '  and will contiune to be populated directly from the LDAP Dir entry object.
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)

                                If Selection.SourceRecipient.IsSourceOffice365based Then
                                    Dim sourceO365 As MSOL.MsolUser = Selection.SourceRecipient.SourceMSOLUser
                                    ' Public instance fields are copied by reflection, just as in
                                    ' the pre-mailbox script.
                                    For Each f As Reflection.FieldInfo In sourceO365.GetType.GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                                        Dim candidate As Object = f.GetValue(Selection.SourceRecipient.SourceMSOLUser)
                                        myUserProps(f.Name) = candidate
                                    Next
                                Else

                                    Dim SrcDirEnum As IDictionaryEnumerator = Selection.SourceRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                    Dim srcprop As PropertyValueCollection

                                    While SrcDirEnum.MoveNext
                                        srcprop = SrcDirEnum.Current
                                        ' Multi-valued and empty attributes fail these type tests
                                        ' and are left out.
                                        If TypeOf (srcprop.Value) Is String OrElse TypeOf (srcprop.Value) Is Integer OrElse TypeOf (srcprop.Value) Is Byte() OrElse TypeOf (srcprop.Value) Is DateTime OrElse TypeOf (srcprop.Value) Is Long OrElse TypeOf (srcprop.Value) Is Byte Then
                                            myUserProps(srcprop.PropertyName) = srcprop.Value

                                        End If

                                    End While
                                End If
                                i.Value = myUserProps


                            Case "dstuserprops"
                                'Note in V4 we are introducing the creation of a Hashtable of common user propeties
                                '   instead of passing the entire DirectoyEntry.  Current script may still use the Full Directory entry
                                '  and will contiune to be populated directly from the LDAP Dir entry object.
                                Dim myUserProps As New Hashtable(StringComparer.OrdinalIgnoreCase)
                                If Selection.TargetRecipient.IsOffice365Based Then
                                    If Selection.TargetRecipient.AdditionalProperties.ContainsKey("MsolUserData") Then
                                        Dim targetO365 As MSOL.MsolUser = Selection.TargetRecipient.AdditionalProperties.Item("MsolUserData")
                                        For Each f As Reflection.FieldInfo In targetO365.GetType.GetFields(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance)
                                            Dim candidate As Object = f.GetValue(targetO365)
                                            myUserProps(f.Name) = candidate
                                        Next
                                    End If
                                Else
                                    Dim DstDirEnum As IDictionaryEnumerator = Selection.TargetRecipient.CurrentDirectoryObject.Properties.GetEnumerator
                                    Dim dstprop As PropertyValueCollection

                                    While DstDirEnum.MoveNext
                                        dstprop = DstDirEnum.Current
                                        If TypeOf (dstprop.Value) Is String OrElse TypeOf (dstprop.Value) Is Integer OrElse TypeOf (dstprop.Value) Is Byte() OrElse TypeOf (dstprop.Value) Is DateTime OrElse TypeOf (dstprop.Value) Is Long OrElse TypeOf (dstprop.Value) Is Byte Then
                                            myUserProps(dstprop.PropertyName) = dstprop.Value

                                        End If

                                    End While
                                End If
                                i.Value = myUserProps

                            Case "srcdirentry"
                                If Not Selection.SourceRecipient.IsSourceOffice365based Then
                                    i.Value = LDAP.Common.CloneDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, "", "")
                                End If
                            Case "dstdirentry"
                                If Not Selection.TargetRecipient.IsOffice365Based Then
                                    i.Value = LDAP.Common.CloneDirEntry(Selection.TargetRecipient.CurrentDirectoryObject, "", "")
                                End If
                            Case "srco365exo"
                                If MigrationPackage.IsOffice365BasedSource Then
                                    Ellerix365Proxy.ConnectO365Powershell(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password)
                                    i.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "srco365mso"
                                If MigrationPackage.IsOffice365BasedSource Then
                                    Ellerix365Proxy.ConnectMSOLPowershell(MigrationPackage.SourceOffice365Info.Office365UserName, MigrationPackage.SourceOffice365Info.Office365Password)
                                    i.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "dsto365exo"
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    Ellerix365Proxy.ConnectO365Powershell(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                                    i.Value = New EllerixEXOProxyScriptRunner(Ellerix365Proxy.ExchSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "dsto365mso"
                                If MigrationPackage.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Exchange2016 Then
                                    Ellerix365Proxy.ConnectMSOLPowershell(MigrationPackage.TargetOffice365Info.Office365UserName, MigrationPackage.TargetOffice365Info.Office365Password)
                                    i.Value = New EllerixMSOProxyScriptRunner(Ellerix365Proxy.MsolSessionID, Ellerix365Proxy.ProxyClient)
                                End If
                            Case "mbxstate"
                                ' The state can only differ from the pre-mailbox value if code run
                                ' in between changed CurrentState.
                                If Selection.MigratedState.CurrentState = MigrationState.DataOnlyBackFillReady Then
                                    i.Value = "Backfill"
                                Else
                                    i.Value = "Cutover"
                                End If

                            Case "isdryrun"
                                i.Value = _MigrationPackage.IsDryRunMode

                        End Select
                    Next
                    Try
                        ' cancelMigration is not read after this script, so the post-mailbox
                        ' script cannot cancel the mailbox.
                        UseThisScript.Run()
                    Catch ex As Exception
                        ' A script error here is only logged as a warning with no Selection;
                        ' result and the backfill handling below are unaffected.
                        WarningEvent("An error occured during script execution.  Script errors here do not prevent completion of the mailbox:" + vbCrLf + ex.ToString, 200)

                    End Try

                End If
            End If
        End If
#End Region


        ' Without the background migrator, CurrentState is left as it is and result returns
        ' unchanged.
        If _MigrationPackage.UseBackgroundMigrator Then
            Using PackageSettings As New FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                PackageSettings.GetDatafromFile(False)
                ' The first pass sets the flag and state and then leaves. GoTo out of the Using
                ' block still disposes the file, and result stays OK.
                If Not PackageSettings.HasProp("DATAONLYBACKFILLREADY") Then
                    Selection.MigratedState.CurrentState = MigrationState.DataOnlyBackFillReady
                    PackageSettings.SetProp("DATAONLYBACKFILLREADY", True)
                    PackageSettings.WriteDataToFIle()
                    GoTo Home
                Else
                    'Data Only Processing done here
                    PackageSettings.SetProp("StageTwoCompleted", True)
                    ' Because DATAONLYBACKFILLREADY is never cleared here, every later pass takes
                    ' this branch and marks the migration complete again.
                    PackageSettings.WriteDataToFIle()
                    Selection.MigratedState.CurrentState = MigrationState.DataOnlyBackfillMigrationComplete

                End If
            End Using
        End If

' Every GoTo in the method lands here, and the early Return statements bypass it; result is
' returned as set by the last failing step, or OK.
Home:

        Return result


    End Function
#End Region








End Class
