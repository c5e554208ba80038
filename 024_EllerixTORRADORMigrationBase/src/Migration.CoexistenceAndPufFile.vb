' Builds the coexistence object for one selected recipient and carries it through the later
' per-recipient steps. Those steps write profile control (PUF) entries, reset or modify the source
' object, assign rights, apply AD and Exchange settings, and cache alternate-recipient and
' send-on-behalf delegate data on target objects. In backup-user mode DoCoexistCreate saves the
' backup user's mail address and the source's original directory values in a .dat file beside the
' migration package. In the TargetPreMigration scenario DoPufFileO365 reads that address back from
' the same file, so the coexistence step must have written it first. All methods report through
' StatusEvent, WarningEvent and ErrorEvent and read options from the shared _MigrationPackage.
' Failures that go no further are gathered in _Exceptions, and _SobDelegates and _Office365SOBs
' hold delegate data between calls.
Imports System.Collections.Generic
Imports System.DirectoryServices
Imports System.Management.Automation
Imports System.Net.Mail
Imports System.Net.Mime.MediaTypeNames
Imports System.Text.RegularExpressions
Imports Migration.Base.MAPI
Imports OPATH = Ellerix.TORRADORAppEntries.Application.Settings.Application.Company.CoExist.PreSeed.Path
Imports AppClass = Ellerix.TORRADORAppEntries.Application.Settings
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.HelperClass
Imports ExchSchemaVersion = Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion
Imports System.Management.Automation.Runspaces
Imports Ellerix.PowerShellBridge
Imports EllerixAdHelperClass = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper
Imports DomainObjectsNS = Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.AutoDiscoverHelper.ExchWebServiceIF

Partial Public Class Migration
    Implements IDisposable

#Region "Privates"


#End Region

    ''' <summary>
    ''' Returns OK at once when coexistence is off. Otherwise, except for Contact2Contact, it first
    ''' looks for an object already tied to the source's legacyExchangeDN. In legacy contact mode a
    ''' match is deleted and the build goes on. In backup-user mode a match stops the run with
    ''' Failed. It then builds the contact or backup mail user, and any exception during search or
    ''' build returns Failed in contact mode and Failed_RollBack in backup-user mode.
    ''' </summary>
    Private Function DoCoexistCreate(ByVal Selection As DomainObjectsNS.MigrationSelection) As RunState
        ' Read once and used to choose the search function, how a duplicate is handled, which
        ' object is built and which failure state is returned.
        Dim legacyOnlyMethod As Boolean = MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance

        If _MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then

            Try
                ' Stays empty when no existing object is found; otherwise it holds the value the
                ' search returns, which is later passed to GetAdObject to bind the duplicate.
                Dim contactExists As String = String.Empty

                ' Contact2Contact migrations skip the duplicate search entirely and go straight to
                ' the build.
                If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchSchemaVersion.Contact2Contact Then
                    'Phase Search Only If warranted
                    If legacyOnlyMethod Then
                        Me.StatusEvent(Selection, STR_SearchingForestForExistingcoexistenceWithLegacyExcha & Me.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True), True, 606, Nothing)
                    Else
                        ' Only the logged text differs between modes here; the search call below
                        ' receives the plain legacyExchangeDN in both cases.
                        Me.StatusEvent(Selection, STR_SearchingForestForExistingcoexistenceWithLegacyExcha & Me.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True) & "MIGRATED", True, 606, Nothing)
                    End If

                    If legacyOnlyMethod Then
                        contactExists = SearchForSourceDupeContact(Selection, Me.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True))
                    Else
                        contactExists = SearchForSourceDupeMailUser(Selection, Me.GetProp(Selection.SourceRecipient.CurrentDirectoryObject, "legacyExchangeDN", True))
                    End If


                    ' A non-empty result means an earlier coexistence object for this source was
                    ' found in the forest.
                    If contactExists <> String.Empty Then
                        If Not legacyOnlyMethod Then
                            ' In backup-user mode an existing backup object means an earlier
                            ' migration left the source changed, so the run stops with Failed and
                            ' nothing is built or rolled back here.
                            ErrorEvent(Selection, "An existing backup co-existence mailbox object already exists. You must use the rollback tool in order properly restore the source object prior to attempting a new migration. The existing object is: " & contactExists, New Exception("Existing mailbox found error"), True)
                            DoCoexistCreate = RunState.Failed
                            Exit Function

                        Else
                            ' In contact mode the duplicate contact is only warned about and then
                            ' deleted, so the new contact can take its place.
                            WarningEvent(Selection, STR_FoundExistingObjectInDirectoryAttemptingToRemov & contactExists, 609)
                            'remove it from directory.
                            Try
                                With _MigrationPackage.SourceEnvironment.DomainController
                                    ' Binds the duplicate with the source domain controller's
                                    ' domain and credentials, the same environment the search ran
                                    ' against.
                                    Dim targetObject As DirectoryEntry = EllerixAdHelperClass.GetAdObject(contactExists, .Domain, .UserName, .Password, False, False, Nothing)
                                    If targetObject IsNot Nothing Then
                                        Dim objectParent As DirectoryEntry = targetObject.Parent
                                        If objectParent Is Nothing = False Then
                                            ' Deletion is done through the parent container, and
                                            ' CommitChanges on the parent is what writes the
                                            ' removal to the directory.
                                            objectParent.Children.Remove(targetObject)
                                            objectParent.CommitChanges()
                                            StatusEvent(Selection, STR_RemovedDuplicateObjectFromDirectory, False, 610, Nothing)
                                            ' By this point the deletion is already committed, so
                                            ' errors while closing or disposing the entries are
                                            ' only recorded in _Exceptions.
                                            Try
                                                objectParent.Close()
                                                objectParent.Dispose()
                                                targetObject.Dispose()
                                            Catch ex As Exception
                                                _Exceptions.Add(ex)
                                            End Try
                                        End If
                                    End If
                                End With

                            Catch ex As Exception
                                ' A failed deletion is reported as an error but does not stop the
                                ' method; the build below still runs.
                                ErrorEvent(Selection, STR_CouldNotRemoveDuplicateContactFromDirectoryYouSh, ex, True)
                            End Try
                        End If

                    End If
                End If

                If _MigrationPackage.MigrationType.SourceExchangeVersion = ExchSchemaVersion.Contact2Contact Then
                    StatusEvent(Selection, STR_StartingBuildOfContactInSourceDirectory55, True, 600, Nothing)
                    DoCreate55CustomRecipient(Selection)

                Else
                    StatusEvent(Selection, STR_StartingBuildOfContactInSourceDirectory, True, 600, Nothing)
                    If legacyOnlyMethod Then
                        DoCreateCustomRecipient(Selection)
                    Else
                        ' Backup-user mode creates the backup mailbox user and then records its
                        ' details for later steps and for restoring the source.
                        DoCreateBackupMailboxUser(Selection, False, "")

                        ' The .dat path is the package file path with its extension replaced, e.g.
                        ' "C:\jobs\run1.xml" becomes "C:\jobs\run1.dat". Existing contents are
                        ' loaded before the properties below are set and written back.
                        Using pufF As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            pufF.GetDatafromFile(False)
                            ' The coexistence object's mail address is stored as
                            ' BackupUserTargetAddress; DoPufFileO365 reads this key to write the
                            ' backup-user PUF entry.
                            pufF.SetProp("BackupUserTargetAddress", Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentCoexistanceObject, "mail", vbCr))
                            pufF.SetProp("UsingNewBackupUserForCoexistence", True)
                            pufF.SetProp("BackupUserGUIDSwappedDateTime", Date.Now)
                            ' The BRU* keys capture the coexistence object's GUID and the source's
                            ' legacyExchangeDN, info, mailNickname, proxy addresses and
                            ' hide-from-address-lists flag as they are before the source is
                            ' changed.
                            pufF.SetProp("BRUGUID", Selection.TargetRecipient.CurrentCoexistanceObject.Guid.ToString)
                            pufF.SetProp("BRULEGDN", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "LegacyExchangeDN", vbCr))
                            pufF.SetProp("BRUInfo", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "info", vbCr))
                            pufF.SetProp("BRUmailNickname", Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mailNickname", vbCr))
                            pufF.SetProp("BRUProxys", String.Join(vbCr, GetProxyAddressesFromDirEntry(Selection.SourceRecipient.CurrentDirectoryObject, False)))
                            pufF.SetProp("BRUHideFromAB", GetBooleanProp(Selection.SourceRecipient.CurrentDirectoryObject, "msExchHideFromAddressLists"))
                            ' Nothing is persisted until this write; an exception before it leaves
                            ' the .dat file as it was.
                            pufF.WriteDataToFIle()
                        End Using

                    End If

                End If

                ' Logs the coexistence object's directory properties after creation so its final
                ' state appears in the event log.
                Me.StatusEvent(Selection, "Coexistence object AD properties after creation are as follows..." & Ellerix.TORRADORCommon.EllerixADHelperClass.DirPropsToEventString(Selection.TargetRecipient.CurrentCoexistanceObject), False, 601, Nothing)
                StatusEvent(Selection, STR_CompletedBuildOfContactInSourceDirectory, True, 602, Nothing)

                Return RunState.OK

            Catch ex As Exception
                ErrorEvent(Selection, STR_CouldNotBuildTheSourceContactObject, ex, True)
                If legacyOnlyMethod Then
                    Return RunState.Failed
                Else
                    ' Backup-user mode returns Failed_RollBack because the backup user may already
                    ' exist and need undoing; contact mode returns plain Failed.
                    Return RunState.Failed_RollBack
                End If

            End Try

        Else
            ' Coexistence is disabled, so no object is built and the step counts as successful.
            Return RunState.OK
        End If
    End Function

    ''' <summary>
    ''' Writes the profile control entry for an Office 365 target, taking server names and X500
    ''' values from the MAPI class's entry-ID-derived properties. In the TargetPreMigration scenario
    ''' it writes a second entry for the backup user's address. A WritePUFException sends the failed
    ''' line to a puf.failures file, and other exceptions are only reported.
    ''' </summary>
    Private Sub DoPufFileO365(ByVal Selection As DomainObjectsNS.MigrationSelection)
        Dim pufString As String = ""
        ' Does nothing beyond a status message unless profile manager integration is enabled, and
        ' reports an error when no control file location is set.
        If Me._MigrationPackage.UISettings.UIClientProfileProvision.UseEllerixProfileManager Then
            If Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation <> String.Empty Then

                Try

                    Me.StatusEvent(Selection, "Creating Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, True, 454)

                    ' First entry uses the source recipient's primary SMTP address; the returned
                    ' string is the entry text, which is logged below.
                    pufString = WriteProfileControlEntry(Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation,
                                                                            Selection.TargetRecipient.TargetDisplayName,
                                                                            Selection.SourceRecipient.LegacyExchangeDN,
                                                                            Selection.SourceRecipient.SourceServerName,
                                                                            Me._MapiClass.TargetMailboxServernameFromEntryID,
                                                                            Me._MapiClass.TargetMailboxX500FromEntryID,
                                                                            Me._MapiClass.TargetMailboxServerX500FromEntryID,
                                                                            Selection.SourceRecipient.PrimarySmtp,
                                                                            Me._MapiClass.TargetMailboxServernameFromEntryID,
                                                                            Selection)

                    Me.StatusEvent(Selection, "Created Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, True, 454)
                    Me.StatusEvent(Selection, vbTab & "PUF ENTRY = " & pufString, True, 455)


                    ' Only in TargetPreMigration is a second entry added for the backup user. It
                    ' has the same server and X500 values, but the SMTP address is replaced by the
                    ' one DoCoexistCreate stored.
                    If MigrationPackage.CurrentMigrationScenario = MigrationScenario.TargetPreMigration Then

                        Dim BackupMailboxForTarget As String = ""
                        ' Reads the same .dat file DoCoexistCreate writes, resolved from the
                        ' package file path in the same way.
                        Using pufF As New Ellerix.TORRADORCommon.FileProps(IO.Path.ChangeExtension(_MigPackageFileLocation, ".dat"), False)
                            pufF.GetDatafromFile()
                            BackupMailboxForTarget = pufF.GetProp("BackupUserTargetAddress")
                        End Using

                        pufString = WriteProfileControlEntry(Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation,
                                                                            Selection.TargetRecipient.TargetDisplayName,
                                                                            Selection.SourceRecipient.LegacyExchangeDN,
                                                                            Selection.SourceRecipient.SourceServerName,
                                                                          Me._MapiClass.TargetMailboxServernameFromEntryID,
                                                                            Me._MapiClass.TargetMailboxX500FromEntryID,
                                                                            Me._MapiClass.TargetMailboxServerX500FromEntryID,
                                                                            BackupMailboxForTarget,
                                                                            Me._MapiClass.TargetMailboxServernameFromEntryID, Selection)

                        Me.StatusEvent(Selection, "Created Profile Manager control file BKU entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, True, 454)
                        Me.StatusEvent(Selection, vbTab & "PUF ENTRY = " & pufString, True, 455)

                    End If

                Catch ex As WritePUFException
                    ' Fallback file for entries that could not be written to the main control
                    ' file; each failed line is appended with CRLF, so repeated failures build up
                    ' one line each.
                    Dim outFile As String = IO.Path.Combine(Me._MigPackageFileLocation, "puf.failures")
                    Me.ErrorEvent(Selection, "Could not create Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, ex, True)
                    Try

                        ' PufLine carries the exact entry text that failed, so it can be appended
                        ' to the main file by hand later.
                        IO.File.AppendAllText(outFile, ex.PufLine & vbCrLf)
                        StatusEvent(Selection, "PUF ENTRY has been written to the following alternate location: " & outFile & ".  The contents of this file should be manually appended to the main puf ASAP.", True, 456)

                    Catch exx As Exception
                        ' If even the fallback write fails, only a status message is raised; the
                        ' entry text is not logged here.
                        StatusEvent(Selection, "PUF ENTRY could not be written to the following alternate location: " & outFile & ".", True, 457)
                    End Try
                Catch ex As Exception
                    ' Any other exception is reported as an error with no fallback file written.
                    Me.ErrorEvent(Selection, "Could not create Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, ex, True)
                End Try
            Else
                'Notify user that the provision file is not defined
                Me.ErrorEvent(Selection, "Profile control file location is not specified. No control file entry can be written.", New IO.FileNotFoundException("No control File"), True)
                Exit Sub
            End If
        Else
            StatusEvent(Selection, "No Ellerix Profile Update Manager control entry will be made and Profile Manager integration has been disabled", True, 440)

        End If

    End Sub

    ''' <summary>
    ''' Writes the profile control entry for a non-Office 365 target. The SMTP alias comes from the
    ''' target's mail attribute, or the source's in an intra-org migration, and falls back to the
    ''' source primary SMTP address. Server name, FQDN and server legacy DN are chosen by target
    ''' Exchange version: CAS server values for the unknown-version value, a server ID-based DN for
    ''' names ending 2013, 2016 or 2019, and mailbox store host values otherwise.
    ''' </summary>
    Private Sub DoPufFile(ByVal Selection As DomainObjectsNS.MigrationSelection, ByVal TrgMailStore As ExStoreDB, ByVal TargetLegDN As String)
        Dim AliasFromSMTP As String = ""
        If Selection.TargetRecipient.CurrentDirectoryObject IsNot Nothing Then
            ' In an intra-org migration both directory objects are in the same forest, so the
            ' source object's mail attribute is used.
            If MigrationPackage.MigrationType.IntraOrgMigration Then 'Yes both AD object are local.         
                AliasFromSMTP = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.SourceRecipient.CurrentDirectoryObject, "mail", vbCr)
            Else
                AliasFromSMTP = Ellerix.CommonClasses.LDAP.Common.GetStringProp(Selection.TargetRecipient.CurrentDirectoryObject, "mail", vbCr)
            End If

        End If
        ' Covers both a missing target directory object and an empty mail attribute.
        If String.IsNullOrEmpty(AliasFromSMTP) Then
            AliasFromSMTP = Selection.SourceRecipient.PrimarySmtp(True)
        End If

        Dim pufString As String = ""
        If Me._MigrationPackage.UISettings.UIClientProfileProvision.UseEllerixProfileManager Then
            If Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation <> String.Empty Then
                Try
                    Me.StatusEvent(Selection, "Creating Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, True, 454)
                    ' For the unknown-version value all server values come from the target
                    ' recipient's CAS server entry.
                    If Me._MigrationPackage.MigrationType.TargetExchangeVersion = ExchSchemaVersion.EllerixUnknown Then
                        pufString = WriteProfileControlEntry(Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation,
                                                                            Selection.TargetRecipient.TargetDisplayName,
                                                                            Selection.SourceRecipient.LegacyExchangeDN,
                                                                            Selection.SourceRecipient.SourceServerName,
                                                                            Selection.TargetRecipient.CASServer.FQDN,
                                                                            TargetLegDN,
                                                                            Selection.TargetRecipient.CASServer.LegDN,
                                                                            AliasFromSMTP,
                                                                            Selection.TargetRecipient.CASServer.ServerName,
                                                                            Selection)

                    ElseIf System.Text.RegularExpressions.Regex.IsMatch(Me._MigrationPackage.MigrationType.TargetExchangeVersion.ToString, "201[369]$") Then

                        ' For version names ending in 2013, 2016 or 2019 (matched by "201[369]$"),
                        ' the server legacy DN keeps the CAS server's DN up to its last "/" and
                        ' swaps the last part for the server ID.
                        Dim TargetServerLegDN2k13 As String = Selection.TargetRecipient.CASServer.LegDN
                        ' Example: "/o=Org/ou=Admin/cn=Configuration/cn=Servers/cn=CAS01" with
                        ' Ex2013ServerID "abc" gives
                        ' "/o=Org/ou=Admin/cn=Configuration/cn=Servers/cn=abc".
                        TargetServerLegDN2k13 = TargetServerLegDN2k13.Substring(0, TargetServerLegDN2k13.LastIndexOf("/")) & "/cn=" & Selection.TargetRecipient.Ex2013ServerID

                        ' The server ID is passed in both server-name positions for these
                        ' versions.
                        pufString = WriteProfileControlEntry(Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation,
                                                            Selection.TargetRecipient.TargetDisplayName,
                                                            Selection.SourceRecipient.LegacyExchangeDN,
                                                            Selection.SourceRecipient.SourceServerName,
                                                            Selection.TargetRecipient.Ex2013ServerID,
                                                            TargetLegDN,
                                                            TargetServerLegDN2k13,
                                                            AliasFromSMTP,
                                                            Selection.TargetRecipient.Ex2013ServerID, Selection)

                    Else

                        ' Other versions take the FQDN from TargetServerFQDN, or resolve the
                        ' store's host name when it is empty. IIf evaluates both arguments, so
                        ' ResolveHosttoFQDN is called either way. The server legacy DN is read
                        ' from the store's owning server entry.
                        pufString = WriteProfileControlEntry(Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation,
                                                                            Selection.TargetRecipient.TargetDisplayName,
                                                                            Selection.SourceRecipient.LegacyExchangeDN,
                                                                            Selection.SourceRecipient.SourceServerName,
                                                                            IIf(Selection.TargetRecipient.TargetServerFQDN = String.Empty, Me.ResolveHosttoFQDN(TrgMailStore.GetDBHostServerName), Selection.TargetRecipient.TargetServerFQDN),
                                                                            TargetLegDN,
                                                                            Ellerix.TORRADORCommon.EllerixADHelperClass.GetStringProp(TrgMailStore.GetStoreOwningServer_DirectoryEntry(), "legacyexchangedn", vbCr),
                                                                            AliasFromSMTP,
                                                                            TrgMailStore.GetDBHostServerName, Selection)

                    End If


                    Me.StatusEvent(Selection, "Created Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, True, 454)
                    Me.StatusEvent(Selection, vbTab & "PUF ENTRY = " & pufString, True, 455)
                Catch ex As WritePUFException
                    ' Same fallback as in DoPufFileO365: the failed line is appended to
                    ' puf.failures and the user is told to merge it by hand.
                    Dim outFile As String = IO.Path.Combine(Me._MigPackageFileLocation, "puf.failures")
                    Me.ErrorEvent(Selection, "Could not create Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, ex, True)
                    Try
                        IO.File.AppendAllText(outFile, ex.PufLine & vbCrLf)
                        StatusEvent(Selection, "PUF ENTRY has been written to the following alternate location: " & outFile & ".  The contents of this file should be manually appended to the main puf ASAP.", True, 456)
                    Catch exx As Exception
                        StatusEvent(Selection, "PUF ENTRY could not be written to the following alternate location: " & outFile & ".", True, 457)
                    End Try
                Catch ex As Exception
                    Me.ErrorEvent(Selection, "Could not create Profile Manager control file entry in file " & Me._MigrationPackage.UISettings.UIClientProfileProvision.ProfileControlFileLocation, ex, True)
                End Try
            Else

                ' The exception is built only to carry the message to ErrorEvent; nothing is
                ' thrown.
                Me.ErrorEvent(Selection, "Profile control file location is not specified. No control file entry can be written.", New IO.FileNotFoundException("No control File"), True)
                Exit Sub
            End If
        Else
            StatusEvent(Selection, "No Ellerix Profile Update Manager control entry will be made and Profile Manager intergration has been disabled", True, 440)

        End If
    End Sub

    ''' <summary>
    ''' Runs the post-mailbox script only when enabled; a script failure is reported but not
    ''' rethrown, so the migration carries on.
    ''' </summary>
    Private Sub DoPostMailboxScript(ByVal Selection As DomainObjectsNS.MigrationSelection)
        If (Me._MigrationPackage.UISettings.UIMigrationOptions.PostMailboxScript.RunScript) Then
            Try
                Me.RunScript(Selection, Me._MigrationPackage.UISettings.UIMigrationOptions, Migration.ScriptMode.PostMailboxScript)
            Catch ex As Exception
                Me.ErrorEvent(Selection, STR_PostMailboxScriptFailedToExecute, ex, True)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Sets the source object to its post-migration state and returns OK, or Failed_RollBack on
    ''' error. Contact2Contact changes nothing. Coexistence in contact mode uses DoSourceMods.
    ''' Backup-user mode must reset Exchange properties before DoSourceModsWithBackUpMailBox.
    ''' Without coexistence, DoSourceMods runs unless the DoNotModifySourceMailboxes setting is
    ''' true.
    ''' </summary>
    Private Function DoSourceObjectCleanup(ByVal Selection As DomainObjectsNS.MigrationSelection) As RunState
        Try
            '======================= Phase 10 is source object cleanup

            StatusEvent(Selection, STR_SettingSourceObjectToPostmigrationState, True, 800, Nothing)

            If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchSchemaVersion.Contact2Contact Then
                If MigrationPackage.UISettings.UICOExistenceSettings.IsCoexistence Then
                    If MigrationPackage.UISettings.UICOExistenceSettings.UseLegacyContactModeForCoexistance Then
                        Me.DoSourceMods(Selection)

                    Else
                        ' If the reset reports failure, the method returns Failed_RollBack at
                        ' once, so the source is not modified and no success status is logged.
                        If Me.DoResetExchangeProps(Selection, FocusObject.Source, False) Then
                            Me.DoSourceModsWithBackUpMailBox(Selection, False, "")
                        Else
                            Return RunState.Failed_RollBack
                        End If
                    End If

                Else 'Not CO-existense scenario
                    ' Lets the source mailbox be left untouched in a non-coexistence migration.
                    If Not ObtainAppSetting("DoNotModifySourceMailboxes", AppSettingType.Boolean, "Control", False, "") Then
                        Me.DoSourceMods(Selection)
                    End If
                End If
            End If


            StatusEvent(Selection, STR_SuccessfullySetSourceObjectSetToPostmigrationSta, True, 801, Nothing)

        Catch ex As Exception
            ' Any exception in these steps is reported and turned into Failed_RollBack.
            ErrorEvent(Selection, STR_ErrorSettingSourceObjectToPostmigrationState, ex, True)
            Return RunState.Failed_RollBack

        End Try

        Return RunState.OK
    End Function


    ''' <summary>
    ''' Returns True when rights assignment succeeds and False after recording and reporting the
    ''' error. The age test runs before the try block, so an exception from it reaches the caller
    ''' rather than giving False. An empty trustee is passed through unchanged.
    ''' </summary>
    Private Function DoAssocExternal(ByVal Selection As DomainObjectsNS.MigrationSelection, Optional UseThisTrusteeforAssignment As String = "") As Boolean

        DoObjectAgeTestFromRightsAssignment(Selection)

        Try
            DoTargetRightsAssigment(Selection, Me._MigrationPackage.SourceEnvironment, UseThisTrusteeforAssignment)
            Return True
        Catch ex As Exception
            Me._Exceptions.Add(ex)
            Me.ErrorEvent(Selection, STR_MailboxRightsAssignmentFailed, ex, True)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Applies AD settings and then Exchange settings. An AD failure is recorded and reported, but
    ''' the Exchange settings are still tried.
    ''' </summary>
    Private Sub StartADSettings(ByVal Selection As DomainObjectsNS.MigrationSelection)
        Dim exchangeErrors As Hashtable

        Try
            Me.DoADSettings(Selection)
        Catch ex As Exception
            Me._Exceptions.Add(ex)
            Me.ErrorEvent(Selection, STR_FailedToSetTargetActiveDirectorySettingPerUI, ex, True)
        End Try

        exchangeErrors = Me.DoExchangeSettings(Selection)
        ' A null or empty hashtable counts as success; any entries are logged and the completion
        ' status is skipped.
        If exchangeErrors IsNot Nothing AndAlso exchangeErrors.Count <> 0 Then
            Me.LogErrors_HT(Selection, exchangeErrors)
            Exit Sub
        End If

        StatusEvent(Selection, STR_CompletedExchangeUISettingsMigrationIfAny, True, 200, Nothing)
    End Sub

    ''' <summary>
    ''' Records the source's alternate recipient on the target so it can be resolved later. The
    ''' altRecipient DN is bound through CloneDirEntry and its legacyExchangeDN read. That value is
    ''' added to the target's otherMailbox values with an "ALTRECIP:" prefix. Contact2Contact
    ''' migrations skip this.
    ''' </summary>
    Private Sub DoAltRecipient(ByVal selection As DomainObjectsNS.MigrationSelection)
        Dim sourceObject As DirectoryEntry = selection.SourceRecipient.CurrentDirectoryObject
        If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchSchemaVersion.Contact2Contact Then
            Dim altRecipientDN As String = Ellerix.CommonClasses.LDAP.Common.GetStringProp(sourceObject, "altRecipient", vbCr)
            Dim legDN As String = ""
            'do not overwrite existing value

            Dim altRecipientEntry As DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(sourceObject, altRecipientDN, "")

            legDN = Ellerix.CommonClasses.LDAP.Common.GetStringProp(altRecipientEntry, "legacyExchangeDN", vbCr)

            ' When the alternate recipient has no legacyExchangeDN, nothing is written.
            If Not String.IsNullOrEmpty(legDN) Then
                Dim destObject As DirectoryEntry = selection.TargetRecipient.CurrentDirectoryObject
                Dim prevvalues As String = Ellerix.CommonClasses.LDAP.Common.GetStringProp(destObject, "otherMailbox", vbCr)

                ' Existing values are kept by joining them with carriage returns and splitting
                ' again. For example, "SOBD:x" plus "/o=Org/cn=Bob" becomes the two values
                ' "SOBD:x" and "ALTRECIP:/o=Org/cn=Bob".
                prevvalues &= vbCr & "ALTRECIP:" & legDN

                Try
                    Ellerix.CommonClasses.LDAP.Common.SetProp(destObject, "otherMailbox", prevvalues.Split(vbCr), True)
                Catch ex As Exception
                    ' A failed write is only a warning, so the migration goes on without the
                    ' cached value.
                    WarningEvent(selection, "Could not cache the Alternate Recipient value for the Delegate Resolver: " & legDN & ".  ERROR:  " & ex.Message, 3056)
                End Try

            End If

        End If

    End Sub

    ''' <summary>
    ''' Translates send-on-behalf delegates when the option is on. For non-Office 365 targets each
    ''' delegate is written to the target's otherMailbox as "SOBD:" plus its name, followed by a
    ''' "HASSOBD:TRUE@" marker in proxyAddresses. For Office 365 in TargetPreMigration only the
    ''' marker, keyed to the source's NativeGuid, goes on the coexistence object. In other Office
    ''' 365 scenarios the values are gathered in _Office365SOBs and nothing is written here.
    ''' </summary>
    Private Sub DoSOBDelegates(ByVal Selection As DomainObjectsNS.MigrationSelection)

        If _MigrationPackage.UISettings.UIDataMigrationOptions.MigrateAndTranslateSendOnBehalfRights Then

            ' Stored in the _SobDelegates field, so the list is available to other members after
            ' this call.
            _SobDelegates = GetSobDelegateList(Selection)

            If _SobDelegates.Count > 0 Then
                StatusEvent(Selection, "Processing " & _SobDelegates.Count & " SOB-Delegates", True, 3053, Nothing)
                If Not Me.MigrationPackage.IsOffice365BasedTarget Then
                    'add the SOB settings to the target object.
                    Dim destObject As DirectoryEntry = Selection.TargetRecipient.CurrentDirectoryObject

                    For Each SOBDelegate As String In _SobDelegates
                        Try
                            ' Each delegate is committed separately, so one failed value is warned
                            ' about and the rest are still written.
                            destObject.Properties("otherMailbox").Add("SOBD:" & SOBDelegate)
                            destObject.CommitChanges()

                        Catch ex As Exception
                            WarningEvent(Selection, "Could not add the SOB Delegate: " & SOBDelegate & ".  " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace, 3055)
                        End Try
                    Next

                    'add a value to the proxyAddresses property that will indicate that we have completed SOB translation by identifing the hasSOBD:TRUE attributes.
                    destObject.Properties("proxyAddresses").Add("HASSOBD:TRUE@" & Guid.NewGuid.ToString)
                    ' This commit is outside any try block, so a failure while adding the marker
                    ' reaches the caller.
                    destObject.CommitChanges()
                    destObject = Nothing
                Else
                    If Me.MigrationPackage.CurrentMigrationScenario = MigrationScenario.TargetPreMigration Then                            'SOB logic for O365
                        Try
                            Dim targetProxyAddresses As String() = Me.GetProxyAddressesFromDirEntry(Selection.TargetRecipient.CurrentCoexistanceObject, False)
                            If targetProxyAddresses IsNot Nothing Then
                                For Each proxy As String In targetProxyAddresses
                                    ' A marker for this source's NativeGuid means the step already
                                    ' ran, which keeps repeat runs from adding duplicates. Exit
                                    ' Sub leaves the whole method, and the distribution-list step
                                    ' below applies only to non-Office 365 targets anyway.
                                    If proxy.Contains("HASSOBD:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid) Then
                                        Exit Sub
                                    End If
                                Next
                            End If


                            ' The marker ties the coexistence object to the source object through
                            ' the source's NativeGuid.
                            Selection.TargetRecipient.CurrentCoexistanceObject.Properties("proxyAddresses").Add("HASSOBD:TRUE@" & Selection.SourceRecipient.CurrentDirectoryObject.NativeGuid)
                            Selection.TargetRecipient.CurrentCoexistanceObject.CommitChanges()

                        Catch ex As Exception
                            ' The error is reported and not rethrown, so the migration goes on.
                            Me.ErrorEvent(Selection, "Failed to update source object for SOB Delegate resolution. ", ex, False)
                        End Try
                    Else
                        ' Collected in the _Office365SOBs field in the same "SOBD:" and
                        ' "HASSOBD:TRUE@" forms used for on-premises targets; nothing goes to the
                        ' directory here.
                        For Each SOBDelegate As String In _SobDelegates
                            _Office365SOBs.Add("SOBD:" & SOBDelegate)
                        Next

                        _Office365SOBs.Add("HASSOBD:TRUE@" & Guid.NewGuid.ToString)
                    End If
                End If

            Else
                ' With no delegates found, the distribution-list delegate step below still runs.
                StatusEvent(Selection, "Processing zero SOB-Delegates", True, 3054, Nothing)
            End If

            If Not Me.MigrationPackage.IsOffice365BasedTarget Then
                If _MigrationPackage.MigrationType.SourceExchangeVersion <> ExchSchemaVersion.Contact2Contact Then
                    ' Distribution-list delegates are migrated before ApplyMigratedDelegates runs,
                    ' and both are skipped for Office 365 targets, Contact2Contact migrations and
                    ' when the DisableSOBDBlMigration setting is set.
                    If Not ObtainAppSetting("DisableSOBDBlMigration", AppSettingType.String, "Control", False, "") Then
                        'migrate the distribution list delegates
                        Me.MigrateSobdBl(Selection)
                        Me.ApplyMigratedDelegates(Selection)
                    End If
                End If
            End If
        Else
            ' The whole send-on-behalf step, including the distribution-list part, is skipped when
            ' the UI option is off.
            StatusEvent(Selection, STR_ExportOfSendOnBehalfOfDelegatesSkippedPerUISetti, False, 200, Nothing)
        End If

    End Sub

End Class
