' Runs the pre-migration checks and the post-copy directory changes for one MigrationSelection,
' reading settings from _MigrationPackage. The checks cover several things: whether the target is
' linked to this source through the Collaboration Suite link attribute, whether contacts can be
' written to the chosen source OU, waits for replication after a new mailbox is created, starting
' a watcher on the target's Exchange service, and finding an associated external account in the
' source rights. A failed check reports through ErrorEvent and sets the ByRef shouldReturn flag to
' True. DoPostADCMods records old source and target attribute values in _RollBackProps, changes
' the ADC-related attributes, and collects failures in _Exceptions instead of throwing them.
Imports System.ComponentModel
Imports System.net.Mail
Imports System.Security.Principal
Imports System.Text.RegularExpressions
Imports Ellerix.CommonClasses
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.Exchange2003
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORMigration.Migration_Base_MAPI
Imports Ellerix.SolutionSettingsManager
Imports Ellerix.SolutionSettingsManager.ExtensionMethods
Imports System.DirectoryServices
Imports System.Net.Mime.MediaTypeNames
Imports System.Runtime.InteropServices
Imports System.Runtime.Remoting.Messaging
Imports System.Threading
Imports System.Xml.XPath
Imports Ellerix.CommonClasses.PSProxy
Imports Ellerix.CommonClasses.PSProxy.Runspaces
Imports Ellerix.CommonClasses.PSProxy.PowershellBridge
Imports Ellerix.EllerixExtensionsAndUtils
Imports Anet = Ellerix.Exchange2003.ADODB

Partial Public Class Migration
       Implements IDisposable

    ' References to these objects (in any other member) MUST check the GlobalLinkAttribute prior to using them
    Private Function DoCollaborationSuiteLinkedObjectTests(ByVal Selection As DomainObjects.MigrationSelection, ByRef srcObjectGuid As String, ByRef tgtObjectGuid As String, ByRef shouldReturn As Boolean) As RunState
        ' Runs only when GlobalLinkAttribute is set. It compares the GUID stored in that attribute
        ' on the target object with the source object's objectGuid, sets
        ' SourceAndTargetAreLinkedByCA, and reports LINKED, CROSS-LINKED or UNLINKED under event
        ' 1112. shouldReturn ends up True only in the cross-linked case. The two ByRef GUID
        ' strings are left unassigned when no link attribute is configured.
        shouldReturn = False
        If Not String.IsNullOrEmpty(GlobalLinkAttribute) Then
            StatusEvent(Selection, "Found Ellerix Collaboration Suite Global Link Attribute '" & GlobalLinkAttribute & _
                "' is in use for this target Exchange org. This attribute will not be copied from source to target", True, CInt("1111"), Nothing)
            ' The source GUID is built from the raw objectGuid bytes, so it is in the hyphenated
            ' string form that the target attribute value is compared against.
            srcObjectGuid = (New Guid(LDAP.Common.GetBinaryProp(Selection.SourceRecipient.CurrentDirectoryObject, "objectGuid", True))).ToString
            tgtObjectGuid = LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, GlobalLinkAttribute, vbCr)
            ' The pattern is not anchored, so any value that contains a GUID-shaped run (with or
            ' without a "Migrating:" prefix) counts as a link. A value that is empty or not
            ' GUID-like falls through to UNLINKED.
            If Not String.IsNullOrEmpty(tgtObjectGuid) AndAlso Regex.IsMatch(tgtObjectGuid, "(?:Migrating:)?[a-f0-9]{8}-(?:[a-z0-9]{4}-){3}[a-f0-9]{12}", RegexOptions.IgnoreCase) Then
                ' The comparison ignores case, so a stored upper-case GUID still matches. For a
                ' source GUID of a1b2c3d4-0000-0000-0000-123456789abc, both
                ' "A1B2C3D4-0000-0000-0000-123456789ABC" and
                ' "Migrating:a1b2c3d4-0000-0000-0000-123456789abc" count as linked.
                If tgtObjectGuid.Equals(srcObjectGuid, StringComparison.OrdinalIgnoreCase) OrElse tgtObjectGuid.Equals("Migrating:"+srcObjectGuid, StringComparison.OrdinalIgnoreCase) Then
                    SourceAndTargetAreLinkedByCA = True
                    StatusEvent(Selection, "LINKED: The source and target directory objects have been identified as linked objects by a Ellerix Collaboration Suite Connection Agreement", True, 1112, Nothing)

                Else
                    SourceAndTargetAreLinkedByCA = False
                    ' The target holds a well-formed GUID that belongs to another source object.
                    ' Continuing would merge the target with the wrong account, so the caller is
                    ' told to stop through shouldReturn.
                    StatusEvent(Selection, "CROSS-LINKED: The target directory object has been identified as a linked object by a Ellerix Collaboration Suite Connection Agreement, but not to the current source object.  " & _
                            "The link attribute contains: " & tgtObjectGuid & ".  Migration will be aborted because target account appears to be linked with a different source account.  Either clear the link attribute (" & GlobalLinkAttribute & ") on the target object or force the related connection agreement to merge with this target object.", True, 1112, Nothing)
                    shouldReturn = True
                    Return RunState.Failed
                End If
            Else
                SourceAndTargetAreLinkedByCA = False
                StatusEvent(Selection, "UNLINKED: The source and target directory objects have been identified as unlinked objects by a Ellerix Collaboration Suite Connection Agreement", True, 1112, Nothing)
            End If
        End If
        Return RunState.Failed
    End Function
    ''' <summary>
    ''' When coexistence is enabled, checks that a contact can be created in the source directory
    ''' before migration goes on. The OU checked is either the source object's own parent container
    ''' or the configured ContactLocationInSource. A False result and an exception are treated the
    ''' same way: an ErrorEvent is raised and shouldReturn is set to True.
    ''' </summary>
    Private Function DoCoexistanceContactTest(ByVal Selection As DomainObjects.MigrationSelection, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        If _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then
            If _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.SameLocationAsSource Then
                ' The distinguishedName of the parent container is used, so the contact would be
                ' created next to the source user.
                Dim ContactOU As String = EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject.Parent, "distinguishedName", vbCr)
                Try
                    ' The last argument tells the write check whether the source is Exchange 5.5.
                    If EllerixADHelperClass.EllerixADHelper.VerifyWriteADContainer(ContactOU, _MigrationPackage.SourceEnvironment, _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55) = False Then
                        ErrorEvent(Selection, "Unable to create a contact in the selected OU (" & ContactOU & ") in the source environment.  This is a requirement based on Coexistence options.  Migration will not continue", New Exception("Source User OU fails object create validation"), True)
                        shouldReturn = True
                        Return RunState.Failed
                    End If
                Catch ex As Exception
                    ErrorEvent(Selection, "Unable to create a contact in the selected OU (" & ContactOU & ") in the source environment.  This is a requirement based on Coexistence options.  Migration will not continue", ex, True)
                    shouldReturn = True
                    Return RunState.Failed
                End Try
            Else
                Try
                    If EllerixADHelperClass.EllerixADHelper.VerifyWriteADContainer(_MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource, _MigrationPackage.SourceEnvironment, _MigrationPackage.MigrationType.SourceExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.Exchange55) = False Then
                        ErrorEvent(Selection, "Unable to create a contact in the selected OU (" & _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource & ") in the source environment.  This is a requirement based on Coexistence options.  Migration will not continue", New Exception("Source User OU fails object create validation"), True)
                        shouldReturn = True
                        Return RunState.Failed
                    End If
                Catch ex As Exception
                    ErrorEvent(Selection, "Unable to create a contact in the selected OU (" & _MigrationPackage.UISettings.UICOExistenceSettings.ContactCreationOptions.ContactLocationInSource & ") in the source environment.  This is a requirement based on Coexistence options.  Migration will not continue", ex, True)
                    shouldReturn = True
                    Return RunState.Failed
                End Try
            End If
        End If
        Return RunState.Failed
    End Function
    'On Multi DC/GC environments, wait a bit after mailbox creation prior to applying permissions to allow document cache populated by Anonymous user to replicate to the rest of the DCs/GCs 
    Private Sub DoMapiMailboxNewWaitTest(ByVal Selection As DomainObjects.MigrationSelection)
        ' Delays permission work until a newly created mailbox is at least NewMailboxWaitSec
        ' seconds old. For example, with a setting of 300 and a mailbox created 120 seconds ago,
        ' newWait is 180 and the thread sleeps for 180000 ms. Every exception is swallowed, so an
        ' unreadable .dat file or setting simply means no wait.
        Try
            ' With null propagation, a missing domain controller or missing DcInfo gives Nothing,
            ' which If turns into False. The wait therefore only happens when more than one DC is
            ' known.
            If If(_MigrationPackage.TargetEnvironment?.DomainController?.DcInfo.TotalDCs > 1, False) Then
                ' The creation flags are kept in a .dat file next to the migration package file,
                ' with the same name and a different extension.
                Using packageDataProps As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    packageDataProps.GetDatafromFile(False)
                    ' Both MailBoxIsNew = True and a MailBoxCreated timestamp are required. A
                    ' mailbox that already existed never triggers the wait.
                    If packageDataProps IsNot Nothing AndAlso packageDataProps.HasProp("MailBoxIsNew") AndAlso packageDataProps.GetProp("MailBoxIsNew") = True AndAlso packageDataProps.HasProp("MailBoxCreated") Then
                        Dim appSettingNewMailboxWaitSec As Integer = HelperClass.ObtainAppSetting("NewMailboxWaitSec", HelperClass.AppSettingType.Int, "Control", False, "")
                        If Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds < appSettingNewMailboxWaitSec Then
                            ' The elapsed time is measured again here, so the sleep covers only
                            ' what is left of the configured period.
                            Dim newWait As Double = (appSettingNewMailboxWaitSec - Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds)
                            StatusEvent(Selection, "Mailbox has just been provisioned.. Waiting until " & Now.AddSeconds(newWait).ToString("s") & " for DC/GC replication to complete..", True, 7073, Nothing)
                            ' The call blocks the current thread for the whole remaining time.
                            ' CInt rounds to the nearest millisecond.
                            Threading.Thread.Sleep(CInt(newWait * 1000))
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
            'do nothing for testing purposes
        End Try
    End Sub
    'On Multi DC/GC o365 hybrid environments, wait a bit after mailbox creation prior to applying permissions to allow document cache populated by Anonymous user to replicate to the rest of the o365 DCs/GCs 
    Private Sub DoMapiMailboxNewWaitTestO365(ByVal Selection As DomainObjects.MigrationSelection)
        ' This is the Office 365 version of the new-mailbox wait. It checks no DC count and uses
        ' the separate NewO365MailboxWaitSec setting. The timing follows the same rule: it sleeps
        ' for the setting minus the seconds since MailBoxCreated, but only while that difference
        ' is positive.
        If _MigrationPackage.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.ExchangeO365 Then
            Try
                ' This repeats the outer version check, so inside the Try it is always True.
                If _MigrationPackage.MigrationType.TargetExchangeVersion = DomainObjects.MigrationType.ExchangeVersion.ExchangeO365 Then
                    Using packageDataProps As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                        packageDataProps.GetDatafromFile(False)
                        If packageDataProps IsNot Nothing AndAlso packageDataProps.HasProp("MailBoxIsNew") AndAlso packageDataProps.GetProp("MailBoxIsNew") = True AndAlso packageDataProps.HasProp("MailBoxCreated") Then
                            Dim appSettingNewMailboxWaitSec As Integer = HelperClass.ObtainAppSetting("NewO365MailboxWaitSec", HelperClass.AppSettingType.Int, "Control", False, "")
                            If Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds < appSettingNewMailboxWaitSec Then
                                Dim newWait As Double = (appSettingNewMailboxWaitSec - Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds)
                                StatusEvent(Selection, "Mailbox has just been provisioned in Office 365.. Waiting until " & Now.AddSeconds(newWait).ToString("s") & " for replication to complete..", True, 7073, Nothing)
                                Threading.Thread.Sleep(CInt(newWait * 1000))
                            End If
                        End If
                    End Using
                End If
            Catch ex As Exception
                'do nothing for testing purposes
            End Try
        End If
    End Sub

    'This is used in Rights Copy step and would have been used in User Creation section if AD Account kit (which creates the target account) was compatible with powershell prov logic therefore ran before powershell v1
    Private Sub DoObjectAgeTestFromRightsAssignment(ByVal Selection As DomainObjects.MigrationSelection)
        ' Used before source-to-target rights are applied. It waits until the new mailbox is 120
        ' seconds old, a fixed value rather than an app setting. For example, a mailbox created 45
        ' seconds ago gives a 75-second sleep, while one created 130 seconds ago gives none.
        Try
            ' As in DoMapiMailboxNewWaitTest, a single DC or missing DC information skips the wait
            ' entirely.
            If If(_MigrationPackage.TargetEnvironment?.DomainController?.DcInfo.TotalDCs > 1, False) Then
                Using packageDataProps As New FileProps(System.IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                    packageDataProps.GetDatafromFile(False)
                    If packageDataProps IsNot Nothing AndAlso packageDataProps.HasProp("MailBoxIsNew") AndAlso packageDataProps.GetProp("MailBoxIsNew") = True AndAlso packageDataProps.HasProp("MailBoxCreated") Then
                        If Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds < 120 Then
                            Dim waitTimeSec As Double = (120 - Date.Now.Subtract(packageDataProps.GetProp("MailBoxCreated")).TotalSeconds)
                            ' The status message shows the remaining seconds unrounded, while the
                            ' sleep below rounds them to whole milliseconds.
                            StatusEvent(Selection, "Mailbox has recently been created.. Waiting " & waitTimeSec.ToString & " Sec. for DC/GC replication to complete before applying source to target access permissions..", True, 7073, Nothing)
                            Threading.Thread.Sleep(CInt(waitTimeSec * 1000))
                        End If
                    End If
                End Using
            End If
        Catch ex As Exception
            'do nothing for testing purposes
        End Try
    End Sub
    ''' <summary>
    ''' Starts a ServiceWatcher on the Exchange service that the migration depends on. For targets
    ''' from 2010 onward it watches MSExchangeRPC on the jump mailbox's CAS server; otherwise it
    ''' watches MSExchangeIS on the mailbox server. A service that is not running fails the user,
    ''' while failing to attach the watcher only raises warning 711.
    ''' </summary>
    Private Function DoExchangeServiceMonitoring(ByVal Selection As DomainObjects.MigrationSelection, ByRef shouldReturn As Boolean) As RunState
        shouldReturn = False
        ' The regex tests the end of the enum member name. For example, Exchange2013 or
        ' Exchange2016 matches, but Exchange2007 does not and takes the MSExchangeIS branch.
        If Regex.IsMatch(_MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[0369]$") Then
            '2010 or higher
            Try
                ' The CAS server is taken from the package-wide jump mailbox, not from the current
                ' selection.
                Me._TargetCASSvrMonitor = New EllerixADHelperClass.EllerixADHelper.ServiceWatcher("MSExchangeRPC", _MigrationPackage.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer.ServerName)
            Catch notRunningEx As EllerixADHelperClass.EllerixADHelper.ServiceNotRunningException
                ' ServiceNotRunningException is caught before the general Exception, so a stopped
                ' service fails the migration instead of only logging a warning.
                ErrorEvent(Selection, "A required Exchange service is not running. Please start this service and restart the migration for this user.", notRunningEx, True)
                shouldReturn = True
                Return RunState.Failed
            Catch ex As Exception
                WarningEvent(Selection, "Could not obtain reference to MSExchangeRPC (Microsoft Exchange RPC Client Access) service on CAS " & _
                    "server " & _MigrationPackage.TargetEnvironment.DomainController.Exchange2010OrHigher_JumpMailbox.TargetRecipient.CASServer.ServerName & " to monitor service status. " & _
                                                                          "Make sure the user " & My.User.CurrentPrincipal.Identity.Name & " is a local administrator of this server or is a member of the Organization Management Role group. " & _
                                                                          "The system will not be able to detect service interruptions.", 711)
            End Try
        Else
            'Exchange 2007 or lower
            Dim ExServer As String = String.Empty
            Try
                ' The server always comes from the first migration selection in the package, not
                ' from the Selection parameter. A reprovision server name, if one is set, takes
                ' priority over the target server name.
                If _MigrationPackage.MigrationSelections(0).TargetRecipient.TargetReprovisionServerName <> String.Empty Then
                    ExServer = _MigrationPackage.MigrationSelections(0).TargetRecipient.TargetReprovisionServerName
                Else
                    ExServer = _MigrationPackage.MigrationSelections(0).TargetRecipient.TargetServerName
                End If
                Me._TargetExSvrMonitor = New EllerixADHelperClass.EllerixADHelper.ServiceWatcher("MSExchangeIS", ExServer)
            Catch notRunningEx As EllerixADHelperClass.EllerixADHelper.ServiceNotRunningException
                ErrorEvent(Selection, "A required Exchange service is not running. Please start this service and restart the migration for this user.", notRunningEx, True)
                shouldReturn = True
                Return RunState.Failed
            Catch ex As Exception
                ' ExServer can still be empty here if reading the selection failed before it was
                ' assigned.
                WarningEvent(Selection, "Could not obtain reference to MSExchangeIS (Microsoft Exchange Information Store) service on server " & ExServer & " to monitor service status. Make sure the user " & My.User.CurrentPrincipal.Identity.Name & " is a local administrator of this server. " & _
                                          "The system will not be able to detect service interruptions.", 711)
            End Try
        End If
    End Function
    ''' <summary>
    ''' When custom Auto map on Outlook 2013 SP1+ is being forced, Target objects will always be set as "Associated" (when used with Create tasks), as the auto map feature activates only on associated accounts during ADprop copy tasks
    ''' </summary>
    ''' <param name="ObjRights"></param>
    ''' <param name="StrExisitngAssocAccount"></param>
    ''' <param name="RequireAccountToBeResolved"></param>
    Private Sub DoLocateAssocExternalFromSource(ByVal ObjRights As Exchange2003.RightsMigration, ByRef StrExisitngAssocAccount As String, Optional RequireAccountToBeResolved As Boolean = True)
        ' Looks for an existing associated external account in the source mailbox rights and
        ' returns its trustee through StrExisitngAssocAccount. It is skipped for Exchange 5.5
        ' sources, when the UI option is off, or when there are no source rights. If no entry
        ' qualifies, the ByRef value keeps whatever the caller passed in.
        If _MigrationPackage.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Exchange55 AndAlso _MigrationPackage.UISettings.UIMigrationOptions.UseExistingAssociatedExternalAccount = True AndAlso ObjRights IsNot Nothing AndAlso ObjRights.SourceRights IsNot Nothing AndAlso ObjRights.SourceRights.Count <> 0 Then
            For i As Integer = 0 To ObjRights.SourceRights.Count - 1
                Dim SrcRightEntry = ObjRights.SourceRights(i)
                ' An entry qualifies when bit value 4 is set in its AccessMask. For example, a
                ' mask of 5 gives 5 And 4 = 4 and matches, while a mask of 2 gives 0 and is
                ' skipped.
                If SrcRightEntry IsNot Nothing AndAlso (SrcRightEntry.AccessMask And CLng(4)) = CLng(4) Then
                    ' If resolution is not required, the first qualifying entry wins. Otherwise
                    ' unresolved entries are skipped, and the first resolved one is returned.
                    If RequireAccountToBeResolved = False Then
                        StrExisitngAssocAccount = SrcRightEntry.Trustee
                        Exit Sub
                    ElseIf SrcRightEntry.IsResolved Then
                        StrExisitngAssocAccount = SrcRightEntry.Trustee
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Prepares source and target objects so that an Active Directory Connector does not replicate
    ''' or re-match them after migration. It clears msExchADCGlobalNames, sets
    ''' Extension-Attribute-10 on the source to NTDSNomatch, and adds or removes the ADCNOREP:
    ''' marker in description. It runs only for a non-null selection when the package has an ADC.
    ''' Each failure is added to _Exceptions, sometimes with a warning, and the remaining steps
    ''' still run.
    ''' </summary>
    Private Sub DoPostADCMods(ByVal selection As DomainObjects.MigrationSelection)
        If selection IsNot Nothing Then
            ' Everything below runs only in ADC coexistence setups.
            If _MigrationPackage.UISettings.UICOExistenceSettings.HasADC Then
                'Deal with ADC Attributes
                Dim SourceADObject As System.DirectoryServices.DirectoryEntry = selection.SourceRecipient.CurrentDirectoryObject
                ' The source global names are cleared only when the UI asks for it or the
                ' migration is within one organisation, and only when the attribute currently
                ' holds a value.
                If _MigrationPackage.UISettings.UICOExistenceSettings.ClearADCAttributes OrElse _MigrationPackage.MigrationType.IntraOrgMigration Then
                    If EllerixADHelperClass.GetStringProp(SourceADObject, "msExchADCGlobalNames", vbCr) <> "" Then
                        Try
                            ' The previous value is pushed to _RollBackProps before it is changed.
                            ' Failing to record it does not stop the change that follows.
                            Dim newRollBack As New RollBackProp
                            newRollBack.Owner = FocusObject.Source
                            newRollBack.PropName = "msExchADCGlobalNames"
                            ' The source value is saved with GetProp in its raw form, while the
                            ' target step below saves the string form from GetStringProp.
                            newRollBack.Value = EllerixADHelperClass.GetProp(SourceADObject, "msExchADCGlobalNames", False)
                            _RollBackProps.Push(newRollBack)
                        Catch x As Exception
                            _Exceptions.Add(x)
                        End Try
                        ' This queues an ADCREP$ marker in otherMailbox, built from the target
                        ' path hash in hex. For example, a hash of 255 gives "ADCREP$FF", and a
                        ' negative hash gives eight hex digits. The marker is written by the same
                        ' CommitChanges as the clear below.
                        SourceADObject.Properties("otherMailbox").Add("ADCREP$" & selection.TargetRecipient.CurrentDirectoryObject.Path.GetHashCode.ToString("X2"))
                        Try
                            SourceADObject.Properties("msExchADCGlobalNames").Clear()
                            SourceADObject.CommitChanges()
                        Catch ex As Exception
                            _Exceptions.Add(ex)
                            ' RefreshCache drops the pending changes after a failed commit,
                            ' including the otherMailbox marker, so later writes to this object do
                            ' not resend them.
                            SourceADObject.RefreshCache()
                            WarningEvent("The property msExchADCGlobalNames could not be cleared on the source Exchange mailbox." & vbCrLf & ex.ToString, 554)
                        End Try
                    End If
                End If
                If _MigrationPackage.MigrationType.IntraOrgMigration OrElse _MigrationPackage.UISettings.UICOExistenceSettings.ClearADCAttributes Then
                    ' This mirrors the source step for the target object, under the same two
                    ' conditions in the opposite order.
                    If EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "msExchADCGlobalNames", vbCr) <> "" Then
                        Try
                            Dim newRollBack As New RollBackProp
                            newRollBack.Owner = FocusObject.Target
                            newRollBack.PropName = "msExchADCGlobalNames"
                            newRollBack.Value = EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "msExchADCGlobalNames", vbCr)
                            _RollBackProps.Push(newRollBack)
                        Catch x As Exception
                            _Exceptions.Add(x)
                        End Try
                        Try
                            selection.TargetRecipient.CurrentDirectoryObject.Properties("msExchADCGlobalNames").Clear()
                            selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                        Catch ex As Exception
                            WarningEvent("The property msExchADCGlobalNames could not be cleared on the target windows account." & vbCrLf & ex.ToString, 555)
                            _Exceptions.Add(ex)
                            ' The cache is refreshed after a failed commit so the uncommitted
                            ' clear does not carry over into the later description and
                            ' Extension-Attribute-10 writes.
                            selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
                        End Try
                    End If
                End If
                ' The existing Extension-Attribute-10 is recorded for rollback only when it holds
                ' a value. No rollback entry is made for an empty attribute.
                If EllerixADHelperClass.GetStringProp(SourceADObject, "Extension-Attribute-10", vbCr) <> "" Then
                    Try
                        Dim newRollBack As New RollBackProp
                        newRollBack.Owner = FocusObject.Source
                        newRollBack.PropName = "Extension-Attribute-10"
                        newRollBack.Value = EllerixADHelperClass.GetStringProp(SourceADObject, "Extension-Attribute-10", vbCr)
                        _RollBackProps.Push(newRollBack)
                    Catch x As Exception
                        _Exceptions.Add(x)
                    End Try
                End If

                ' The source attribute is set to NTDSNomatch every time this branch runs, whether
                ' or not it had a value before.
                Try
                    'this has to be checked with the DS, some reports that it stays set, some that it gets cleared..

                    SetProp(SourceADObject, "Extension-Attribute-10", "NTDSNomatch", True)
                Catch ex As Exception
                    _Exceptions.Add(ex)
                End Try
                'On the targetside
                If EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "Extension-Attribute-10", vbCr) <> "" AndAlso EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "Extension-Attribute-10", vbCr).IndexOf("ntdsnomatch", StringComparison.OrdinalIgnoreCase) = -1 Then
                    Try
                        selection.TargetRecipient.CurrentDirectoryObject.Properties("Extension-Attribute-10").Clear()
                        selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                    Catch ex As Exception
                        selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
                        _Exceptions.Add(ex)
                    End Try
                End If
                ' The source description gets the ADCNOREP: prefix unless the marker already
                ' appears anywhere in it, ignoring case. For example, "Sales" becomes
                ' "ADCNOREP:Sales". No rollback entry is recorded for description.
                If EllerixADHelperClass.GetStringProp(SourceADObject, "description", vbCr) <> "" Then
                    If EllerixADHelperClass.GetStringProp(SourceADObject, "description", vbCr).IndexOf("ADCNOREP:", StringComparison.OrdinalIgnoreCase) = -1 Then
                        Try
                            SetProp(SourceADObject, "description", "ADCNOREP:" & EllerixADHelperClass.GetStringProp(SourceADObject, "description", vbCr), True)
                        Catch x As Exception
                            _Exceptions.Add(x)
                            WarningEvent(("The source Exchange 5.5 object must have ADCNOREP: in its description and it could not be set. Please use ADSIEdit to add this value. The error was: " & x.ToString), 557)
                        End Try
                    End If
                Else
                    ' An empty source description is set to the bare marker.
                    Try
                        SetProp(SourceADObject, "description", "ADCNOREP:", True)
                    Catch x As Exception
                        _Exceptions.Add(x)
                        WarningEvent(("The source Exchange 5.5 object must have ADCNOREP: in its description and it could not be set. Please use ADSIEdit to add this value. The error was: " & x.ToString), 557)
                    End Try
                End If
                'end refresh the description attribute
                If selection.TargetRecipient.HasSourceContact Then
                    'refresh the description attribute
                    If EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "description", vbCr) <> "" Then
                        ' A target that has a source contact gets the same prefix treatment as the
                        ' source object.
                        If EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "description", vbCr).IndexOf("ADCNOREP:", StringComparison.OrdinalIgnoreCase) = -1 Then
                            Try
                                SetProp(selection.TargetRecipient.CurrentDirectoryObject, "description", "ADCNOREP:" & EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "description", vbCr), True)
                            Catch x As Exception
                                _Exceptions.Add(x)
                                WarningEvent("The target object should have ADCNOREP: in its description and it could not be set. Please use ADSIEdit to add this value. The error was: " & x.ToString, 557)
                            End Try
                        End If
                    Else
                        Try
                            SetProp(selection.TargetRecipient.CurrentDirectoryObject, "description", "ADCNOREP:", True)
                        Catch x As Exception
                            _Exceptions.Add(x)
                            WarningEvent("The target object should have ADCNOREP: in its description and it could not be set. Please use ADSIEdit to add this value. The error was: " & x.ToString, 557)
                        End Try
                    End If
                    'end refresh the description attribute
                Else
                    Try
                        ' A description that is only the marker is cleared outright, so no empty
                        ' string has to be written back.
                        If EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "description", vbCr) = "ADCNOREP:" Then
                            selection.TargetRecipient.CurrentDirectoryObject.Properties("description").Clear()
                            selection.TargetRecipient.CurrentDirectoryObject.CommitChanges()
                        Else
                            ' Replace compares case-sensitively by default and removes every
                            ' occurrence. For example, "ADCNOREP:Sales" becomes "Sales", but
                            ' "adcnorep:Sales" stays unchanged. A description without the marker
                            ' is written back as it is.
                            SetProp(selection.TargetRecipient.CurrentDirectoryObject, "description", Replace(EllerixADHelperClass.GetStringProp(selection.TargetRecipient.CurrentDirectoryObject, "description", vbCr), "ADCNOREP:", ""), True)
                        End If
                    Catch x As Exception
                        _Exceptions.Add(x)
                        WarningEvent("The target object should not have ADCNOREP: in its description and it could not be removed. Please use ADSIEdit to remove this value. The error was: " & x.ToString, 557)
                        ' The cache is refreshed so a failed commit, for example after Clear on
                        ' description, does not leave pending changes on the target object.
                        selection.TargetRecipient.CurrentDirectoryObject.RefreshCache()
                    End Try
                End If
            End If
        End If
    End Sub

End Class
