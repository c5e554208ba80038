' DoExtraction turns a migration package's selections into a batch folder of per-user work files.
' It first adjusts each selection and queues it, notes the servers for latency tests, then empties
' the package and saves it as a master file. For each queued selection it reloads that master,
' adds just that one selection, and writes a .dat property file and an .mp package named from the
' user. Along the way it can create and fill an AD LDS batch object and keeps a per-organisation
' match table of source and target users. Appended batches are written as .TEMP and renamed to .mp
' only after the loop, and the method returns the batch folder, or an empty string on most
' failures.
Imports System.ComponentModel
Imports ADObjectBrowser.vb
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports Modioti
Imports System.DirectoryServices
Imports Migration.Common.Base
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports ComponentFactory.Krypton.Navigator
Imports Ellerix.TORRADORCommon.EMC
Imports Ellerix.TORRADORCommon.GeneralHelper
Imports System.Xml
Imports Infragistics.Win.UltraWinExplorerBar
Imports Migration.Base
Imports System.net
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange
Imports Ellerix.ExchangeDelegatesProcessor.Ellerix.CommonClasses.Exchange.Migration
Imports System.Configuration
Imports ProfConfig

Imports Ellerix.TORRADORCommon.GuidBase
Imports PSGraph.Graph
Imports Ellerix.CustomExtension

Imports Ellerix.CustomExtension.Collections
Imports Ellerix.TORRADORCommon.ScriptProxy
Imports UI.Ad.Browser

Imports System.Security.AccessControl

Imports System.Text

Imports PSGraph.Licensing.Product.Licenses
Imports PSGraph.Licensing
Imports PSGraph.Licensing.Product.Licenses.Infrastructure.Types


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region "Batch Handling"
    ''' <summary>
    ''' MakeDir creates a fresh timestamped folder under SaveToPath and writes Master.dat and
    ''' console.dat there; without it SaveToPath itself is the batch folder.
    ''' AppendingToExistingBatch controls whether user packages go straight to .mp or via .TEMP.
    ''' </summary>
    Private Function DoExtraction(ByVal MP As MigrationPackage, ByVal SaveToPath As String, Optional ByVal MakeDir As Boolean = False, Optional ByVal AppendingToExistingBatch As Boolean = False) As String
        'Create a queue of users to extract
        Dim BatchName As String = "Batch - "
        ' The date and time text depends on culture and usually holds characters such as '/' or
        ' ':', which the loop below replaces with '_' so the name can serve as a folder name and
        ' as the AD LDS batch name.
        Dim BatchFilename As String = BatchName & Now.ToShortDateString & "." & Now.ToLongTimeString

        Dim batchFolderName As New Text.StringBuilder(BatchFilename)

        For Each c As Char In IO.Path.GetInvalidFileNameChars
            batchFolderName.Replace(c, "_"c)
        Next c

        Dim BatchPath As String = String.Empty

        If MakeDir Then
            BatchPath = SaveToPath & "\" & batchFolderName.ToString
        Else
            BatchPath = SaveToPath
        End If
        If MakeDir Then
            ' A folder with the same cleaned name is removed recursively, so two runs that produce
            ' the same timestamp text overwrite each other rather than mix files.
            If IO.Directory.Exists(BatchPath) Then
                IO.Directory.Delete(BatchPath, True)
            End If
            IO.Directory.CreateDirectory(BatchPath)
        End If
        'MakeDir is True the first time we run the extraction

        Dim q As New Queue(Of MigrationSelection)
        For Each MSS As MigrationSelection In MP.MigrationSelections
            ' The thresholds differ per side (index above 1 for source, above 0 for target); the
            ' ROH settings are stored as Base64 of the button Tag text in the system default
            ' encoding.
            If cboSourceExchangeVersion.SelectedIndex > 1 AndAlso chkUseROHforSource.Checked Then
                MSS.SourceRecipient.UseROHForExchange = True
                MSS.SourceRecipient.ROHSettings = System.Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(btnConfigureROHSource.Tag))
            End If
            If cbotargetExchangeVersion.SelectedIndex > 0 AndAlso chkUseROHforTarget.Checked Then
                MSS.TargetRecipient.UseROHForExchange = True
                MSS.TargetRecipient.ROHSettings = System.Convert.ToBase64String(System.Text.Encoding.Default.GetBytes(btnConfigureROHTarget.Tag))
            End If

            'get the source servers prior to setting up the batch
            If Not MP.ExchangeServersForLatencyTests.Contains(MSS.SourceRecipient.SourceServerName) Then
                MP.ExchangeServersForLatencyTests.Add(MSS.SourceRecipient.SourceServerName)
            End If
            If Not migrationPack.IsOffice365BasedTarget Then

                If MSS.MailboxMergeState = MailboxState.PostMigrated AndAlso Not MP.ExchangeServersForLatencyTests.Contains(MSS.TargetRecipient.TargetServerName) Then
                    MP.ExchangeServersForLatencyTests.Add(MSS.TargetRecipient.TargetServerName)
                End If
                If MSS.MailboxMergeState = MailboxState.TypelessObject AndAlso Not MP.ExchangeServersForLatencyTests.Contains(MSS.TargetRecipient.TargetReprovisionServerName) Then
                    MP.ExchangeServersForLatencyTests.Add(MSS.TargetRecipient.TargetReprovisionServerName)
                End If
            End If
            ' The selection is queued before the package's list is cleared, so the queue becomes
            ' the only holder of the selections.
            q.Enqueue(MSS)
        Next

        'store how many other user exist in this batch
        MP.OriginalBatchCount = MP.MigrationSelections.Count

        ' The directory sync flag is only ever set to True here, never cleared.
        If MP.IsOffice365BasedTarget AndAlso HelperClass.ObtainAppSetting("EnableO365DirSyncAfterProvisioning", HelperClass.AppSettingType.Control) Then
            MP.EnableO365DirSyncAfterProvisioning = True
        End If
        ' After clearing, the saved master holds only shared settings; each per-user package later
        ' gets exactly one selection.
        MP.MigrationSelections.Clear()
        If Not migrationPack.IsDryRunMode AndAlso migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
            Try
                ' The batch object is sized with the queue count. On failure the DN is set empty,
                ' which switches off the per-user AD LDS update and the final membership step,
                ' since both check for a non-empty DN.
                MP.ADLDSSettings.ADLDS_BatchDN = _ADLds.MakeBatchObject(migrationPack.ADLDSSettings, batchFolderName.ToString, q.Count)
            Catch ex As Exception
                MP.ADLDSSettings.ADLDS_BatchDN = String.Empty

                'Log Exception
                Try
                    ' Appends to the log beside the executable with a sortable "s" timestamp; a
                    ' failure to log is ignored.
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                Catch
                End Try
            End Try
        End If

        If HelperClass.ObtainAppSetting("UpdateMetricsToCloud", HelperClass.AppSettingType.Control) Then
            Dim previousCursor = Cursor.Current
            Try
                ' The wait cursor is restored in Finally whether or not the block throws.
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


                MP.BatchInCloud = False

                migrationPack.BatchInCloud = False
            Catch ex As Exception
                Try
                    FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\cloudExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                Catch
                End Try
                MP.BatchInCloud = False

                migrationPack.BatchInCloud = False

                ' With StopBatchOnCloudFail set, CloudError leaves DoExtraction before any batch
                ' file is written; otherwise the error is only logged.
                If HelperClass.ObtainAppSetting("StopBatchOnCloudFail", HelperClass.AppSettingType.Control) = True Then
                    Throw New CloudError
                End If
            Finally
                Me.Cursor = previousCursor
            End Try
        End If


        Dim MasterFilename As String = String.Empty
        ' Master.dat is written only for a new folder; an existing folder keeps its own, so the
        ' package goes to a temporary copy. Each loop pass reloads the package from MasterFilename.
        If MakeDir Then
            ' The old Master.dat is deleted before saving, so the master always reflects this
            ' run's package.
            If IO.File.Exists(BatchPath & "\Master.dat") Then
                IO.File.Delete(BatchPath & "\Master.dat")
            End If
            MasterFilename = BatchPath & "\Master.dat"
        Else
            ' The temporary master is deleted at the end only in this non-MakeDir case.
            MasterFilename = IO.Path.GetTempFileName
        End If
        MP.SaveToFile(MasterFilename)

        ' A new GUID names the instruction package, so each extraction adds its own .drpkg beside
        ' any earlier ones.
        Dim idname As String = BatchPath & "\" & Guid.NewGuid.ToString & ".drpkg"

        If Not IO.File.Exists(idname) Then
            ' For Office 365 targets the instructions hold the Office 365 credentials, plus the
            ' source LDAP path and domain credentials in the SharePointExchange scenario. Other
            ' targets get the target LDAP path and credentials, plus the MAPI account when one is
            ' set.
            If migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365Version Then
                If migrationPack.CurrentMigrationScenario = MigrationScenario.SharePointExchange Then
                    IO.File.WriteAllText(idname, DelegateResolverInstructionPackage.GetInstructionString(New DelegateResolverInstructionPackage(MP.TargetOffice365Info.Office365UserName, MP.TargetOffice365Info.Office365Password, String.Concat("LDAP://", MP.SourceEnvironment.DomainController.DomainControllerName), String.Concat(MP.SourceEnvironment.DomainController.Domain, "\", MP.SourceEnvironment.DomainController.UserName), MP.SourceEnvironment.DomainController.Password)))
                Else
                    IO.File.WriteAllText(idname, DelegateResolverInstructionPackage.GetInstructionString(New DelegateResolverInstructionPackage(MP.TargetOffice365Info.Office365UserName, MP.TargetOffice365Info.Office365Password)))
                End If
            Else
                If Not String.IsNullOrEmpty(migrationPack.TargetEnvironment.MapiAccount) Then
                    IO.File.WriteAllText(idname, DelegateResolverInstructionPackage.GetInstructionString(New DelegateResolverInstructionPackage(String.Concat("LDAP://", MP.TargetEnvironment.DomainController.DomainControllerName), MP.TargetEnvironment.DomainController.Domain, MP.TargetEnvironment.DomainController.UserName, MP.TargetEnvironment.DomainController.Password, migrationPack.TargetEnvironment.MapiAccount, migrationPack.TargetEnvironment.MapiPassword)))
                Else
                    IO.File.WriteAllText(idname, DelegateResolverInstructionPackage.GetInstructionString(New DelegateResolverInstructionPackage(String.Concat("LDAP://", MP.TargetEnvironment.DomainController.DomainControllerName), MP.TargetEnvironment.DomainController.Domain, MP.TargetEnvironment.DomainController.UserName, MP.TargetEnvironment.DomainController.Password)))
                End If
            End If
        End If

        Dim sdfFile As String = ScriptPickerControl.PersistedStorageFileLocation
        Try
            'save a local copy of the scripts used to save allocation time with the migration
            If Not System.IO.File.Exists(sdfFile) Then
                ' The script store is written first if missing, so the copy below has a source
                ' file.
                ScriptPickerControl.SaveScripts()
            End If

            ' File.Copy does not overwrite here, so a folder that already holds the .sdf file (for
            ' example when appending) throws; that lands in the Catch and is only logged, and the
            ' batch goes on.
            IO.File.Copy(sdfFile, BatchPath & "\" & IO.Path.ChangeExtension(ScriptPickerControl.PersistedStorageFilename, "sdf"))
        Catch ex As Exception

            IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigration.DoExtraction" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
        End Try

        If MakeDir Then
            ' GetDatafromFile loads any existing values first, so only these two properties are
            ' changed before writing back.
            Using fp2 As New FileProps(BatchPath & "\console.dat")
                fp2.GetDatafromFile()

                fp2.SetProp("UseBackgroundMigrator", MP.UseBackgroundMigrator)

                fp2.SetProp("AutoStartStageTwo", chkAutoStartStageTwo.Checked)
                fp2.WriteDataToFIle()
            End Using
        End If
        ' The package is dropped here; inside the loop MP is always a fresh load of the master
        ' file.
        MP = Nothing

        pbjobstart.Maximum = q.Count
        Dim MTBLSynch As DataSet = Nothing
        'Open a database file for the orginfo, if the file exists - poll against this
        'Update db with result and save it
        If IO.File.Exists(SaveToPath & "\MatchUserData\" & migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml") Then
            Try
                MTBLSynch = EllerixADHelperClass.LoadSynchTable(SaveToPath & "\MatchUserData\" & migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml")
            Catch ex As Exception
                EllerixADHelperClass.MakeSynchTable(MTBLSynch, migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID)
            End Try
        Else
            EllerixADHelperClass.MakeSynchTable(MTBLSynch, migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID)
        End If

        Dim ListOfUSerDns As New List(Of String)

        Dim failedmailboxRestartThreshold As Integer = 0
        ' The Office 365 threshold applies when either side is Office 365.
        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Office365Version OrElse migrationPack.MigrationType.TargetExchangeVersion = MigrationType.ExchangeVersion.Office365Version Then
            failedmailboxRestartThreshold = HelperClass.ObtainAppSetting("FailedMailboxRestartThresholdO365", HelperClass.AppSettingType.Numeric)
        Else
            failedmailboxRestartThreshold = HelperClass.ObtainAppSetting("FailedMailboxRestartThreshold", HelperClass.AppSettingType.Numeric)
        End If
        Try
            While q.Count <> 0
                Dim ms As MigrationSelection = q.Dequeue
                Dim cuser As SourceRecipient = ms.SourceRecipient
                ' Two 8-digit hex hash codes are joined, giving a 16-character name; for instance
                ' a hash of 255 becomes "000000FF". Identical display name and SMTP give identical
                ' names, which is what the existing-file check below relies on.
                Dim filename As String = String.Concat(cuser.DisplayName.GetHashCode.ToString("X8"), cuser.PrimarySmtp(False).GetHashCode.ToString("X8"))
                If cuser.ISVIPUser Then
                    ' VIP users get a leading "!" on every file name derived from filename.
                    filename = "!" & filename
                End If
                Using fp2 As New FileProps(BatchPath & "\" & filename & ".dat")
                    fp2.GetDatafromFile()
                    With fp2
                        .SetProp("SourceServer", cuser.SourceServerName)
                        .SetProp("Is2010Target", ms.TargetRecipient.Is2010OrHigherTarget)
                        .SetProp("displayname", cuser.DisplayName)
                        .SetProp("SourceMailboxStore", cuser.SourceMailStore)
                        .SetProp("smtp", cuser.PrimarySmtp(False))
                        ' When no target server name is set, the reprovision server is recorded as
                        ' the target Exchange server.
                        If ms.TargetRecipient.TargetServerName = String.Empty Then
                            .SetProp("TargetExchServer", ms.TargetRecipient.TargetReprovisionServerName)
                        Else
                            .SetProp("TargetExchServer", ms.TargetRecipient.TargetServerName)
                        End If

                        If ms.TargetRecipient.Is2010OrHigherTarget Then .SetProp("CasServer", ms.TargetRecipient.CASServer.ServerName)
                        .SetProp("TargetMailboxStore", ms.TargetRecipient.TargetMailStore)
                        .SetProp("FailedMailboxRestartThreshold", failedmailboxRestartThreshold)
                        ' The restart count is reset to 0 on every extraction of this user, while
                        ' the threshold is copied into each user's file.
                        .SetProp("FailedMailboxRestartCount", 0)
                        .WriteDataToFIle()
                    End With


                End Using

                'When we loop MP has no more any migration selection otherwise, bad reference exception will occure.
                MP = Nothing

                ' Reloading the emptied master means the Add below leaves exactly one selection in
                ' this user's package.
                MP = MigrationPackage.LoadFromFile(MasterFilename)
                MP.MigrationSelections.Add(ms)

                If Not migrationPack.IsDryRunMode AndAlso MP.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso MP.ADLDSSettings.ADLDS_BatchDN <> String.Empty Then
                    Try
                        ' The returned DN is stored on the selection before the package is saved,
                        ' and collected for the batch object's member list.
                        ms.SourceRecipient.UserADLDSObjectDNPath = _ADLds.UpdateMigrationSelection(MP.ADLDSSettings, ms, MP)
                        ListOfUSerDns.Add(ms.SourceRecipient.UserADLDSObjectDNPath)
                    Catch ex As Exception
                        ms.SourceRecipient.UserADLDSObjectDNPath = String.Empty

                        'Log Exception
                        Try
                            FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                        Catch
                        End Try
                    End Try
                End If

                Try
                    ' When this user has no .mp file, a new package is written directly: .mp for a
                    ' new batch, .TEMP when appending.
                    If IO.Directory.GetFiles(BatchPath, String.Concat(filename, ".mp"), IO.SearchOption.TopDirectoryOnly).Length = 0 Then
                        If Not AppendingToExistingBatch Then
                            MP.SaveToFile(String.Concat(BatchPath, "\", filename, ".mp"))
                        Else
                            MP.SaveToFile(String.Concat(BatchPath, "\", filename, ".TEMP"))
                        End If
                    Else
                        Dim FilenamesContainingObjectName As New List(Of String)
                        FilenamesContainingObjectName.AddRange(IO.Directory.GetFiles(BatchPath, String.Concat(filename, ".*"), IO.SearchOption.TopDirectoryOnly))
                        Dim ReadyforProcessing As Boolean = True

                        ' A nonzero count converts to True. Any file ending ".Processing" marks
                        ' the user as in progress, and then nothing is renamed or written for that
                        ' user.
                        If FilenamesContainingObjectName.Count Then
                            For Each FilenameContainingObjectName As String In FilenamesContainingObjectName
                                If FilenameContainingObjectName.EndsWith(".Processing") Then
                                    ReadyforProcessing = False
                                End If
                            Next
                        End If
                        If ReadyforProcessing Then
                            For Each FilenameContainingObjectName As String In FilenamesContainingObjectName
                                ' Log, property and pending files stay; other files for this user,
                                ' such as the old .mp, are renamed to .Reselected before the new
                                ' package is saved.
                                If Not FilenameContainingObjectName.EndsWith(".txt", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                    Not FilenameContainingObjectName.EndsWith(".Dat", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                    Not FilenameContainingObjectName.EndsWith(".TEMP", StringComparison.InvariantCultureIgnoreCase) Then
                                    Try
                                        IO.File.Move(FilenameContainingObjectName, IO.Path.ChangeExtension(FilenameContainingObjectName, "Reselected"))
                                    Catch ex3 As Exception
                                        Try
                                            ' If the plain rename fails, the tick count is put in
                                            ' front of the extension, e.g. "ABC.mp" becomes
                                            ' "ABC.<ticks>.Reselected", so repeated reselections
                                            ' do not collide; a second failure is ignored.
                                            IO.File.Move(FilenameContainingObjectName, IO.Path.ChangeExtension(FilenameContainingObjectName, DateTime.Now.Ticks.ToString & ".Reselected"))
                                        Catch
                                        End Try
                                    End Try
                                End If
                            Next
                            If Not AppendingToExistingBatch Then
                                MP.SaveToFile(String.Concat(BatchPath, "\", filename, ".mp"))
                            Else
                                MP.SaveToFile(String.Concat(BatchPath, "\", filename, ".TEMP"))
                            End If
                        End If
                    End If
                Catch ex As Exception
                    ' A write failure for one user is logged and the loop moves on to the next
                    ' user.
                    My.Application.Log.WriteEntry("Could not write the user " & cuser.DisplayName & " to the work queue." & vbCrLf & ex.ToString)
                End Try
                Try
                    ' Progress bar errors, such as going past Maximum, are ignored so they cannot
                    ' stop the batch.
                    pbjobstart.Value += 1
                    pbjobstart.Refresh()
                Catch ex As Exception
                    'Don't worry
                End Try

                If Not migrationPack.IsDryRunMode Then


                    ' A match row is written only when both recipients carry a GUID. Older rows
                    ' for the same source user are deleted first, so the table keeps one row per
                    ' source user.
                    If ms.SourceRecipient.AdditionalProperties.ContainsKey("GUID") AndAlso ms.TargetRecipient.AdditionalProperties.ContainsKey("GUID") Then
                        Dim existingMatchRows As DataRow()
                        ' Exchange 2000 sources are matched by distinguished name, with single
                        ' quotes doubled for the Select filter syntax; other versions are matched
                        ' by source GUID.
                        If migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2000 Then
                            existingMatchRows = MTBLSynch.Tables(MatchUsersDataSetName).Select(String.Concat("SourceDistinguishedName = '", Replace(ms.SourceRecipient.DN, "'", "''"), "'"))
                        Else
                            existingMatchRows = MTBLSynch.Tables(MatchUsersDataSetName).Select("SourceGUID = '" & ms.SourceRecipient.AdditionalProperties("GUID") & "'")
                        End If
                        For Each r As DataRow In existingMatchRows
                            r.Delete()
                        Next
                        Dim matchRow As DataRow = MTBLSynch.Tables(MatchUsersDataSetName).Rows.Add
                        matchRow("SourceGUID") = ms.SourceRecipient.AdditionalProperties("GUID")
                        matchRow("TargetGUID") = ms.TargetRecipient.AdditionalProperties("GUID")
                        matchRow("SourceOrgGUID") = migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID
                        matchRow("TargetORGGUID") = migrationPack.TargetEnvironment.ExchangeOrgInfo.OrgGUID
                        matchRow("DisplayName") = cuser.DisplayName
                        matchRow("SourceDistinguishedName") = cuser.DN
                        matchRow("TargetDistinguishedName") = ms.TargetRecipient.TargetDN
                        matchRow("LastUpdated") = DateTime.Now
                    End If

                End If
            End While

            ' MP is Nothing here when the queue was empty; otherwise it is the last loaded
            ' package, which carries the shared AD LDS settings.
            If Not migrationPack.IsDryRunMode AndAlso MP IsNot Nothing AndAlso MP.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso MP.ADLDSSettings.ADLDS_BatchDN <> String.Empty Then
                Try
                    Dim _dn As String = MP.ADLDSSettings.ADLDS_BatchDN(True)
                    Dim _DomainName As String = MP.ADLDSSettings.ADLDSConnectionInfo.Domain
                    Dim _UserName As String = MP.ADLDSSettings.ADLDSConnectionInfo.UserName
                    Dim _UserPassword As String = MP.ADLDSSettings.ADLDSConnectionInfo.Password
                    Dim oDirObj As DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(_dn, _DomainName, _UserName, _UserPassword, False, False, Nothing)

                    If Not oDirObj Is Nothing Then
                        ' The batch object's member attribute is set to every user DN collected in
                        ' the loop; users whose update failed are not in the list.
                        EllerixADHelperClass.SetProp(oDirObj, "member", ListOfUSerDns.ToArray, True)
                        oDirObj.Close()
                        oDirObj.Dispose()
                    End If
                Catch ex As Exception
                    'Log Exception
                    Try
                        FileIO.FileSystem.WriteAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & " - " & ex.Message & vbCrLf & ex.StackTrace & vbCrLf & vbCrLf, True)
                    Catch
                    End Try
                End Try
            End If


            If Not migrationPack.IsDryRunMode Then


                Try
                    ' The match table is saved only outside dry-run mode, so dry runs leave the
                    ' stored matches unchanged.
                    If Not IO.Directory.Exists(SaveToPath & "\MatchUserData") Then
                        IO.Directory.CreateDirectory(SaveToPath & "\MatchUserData")
                    End If
                    EllerixADHelperClass.SaveSynchTable(MTBLSynch, SaveToPath & "\MatchUserData\" & migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml")
                Catch ex As Exception
                    ' A failure to save the match table is logged and does not fail the batch.
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: DoExtraction" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                End Try

            End If
            If AppendingToExistingBatch Then
                Dim FilenamesContainingObjectName As New List(Of String)
                ' Every .TEMP file in the folder, including any left by an earlier interrupted
                ' append, becomes .mp only after all users are written.
                FilenamesContainingObjectName.AddRange(IO.Directory.GetFiles(BatchPath, "*.TEMP", IO.SearchOption.TopDirectoryOnly))
                For Each FilenameContainingObjectName As String In FilenamesContainingObjectName
                    IO.File.Move(FilenameContainingObjectName, IO.Path.ChangeExtension(FilenameContainingObjectName, ".mp"))
                Next
            End If


        Catch err As InvalidOperationException
        Catch ex As Exception
            ' An InvalidOperationException keeps the folder path as the result, while any other
            ' exception inside the loop section returns an empty string.
            BatchPath = String.Empty
        End Try
        ' Master.dat stays in a new batch folder, and only the temporary master is removed.
        If Not MakeDir Then IO.File.Delete(MasterFilename)
        Return BatchPath
    End Function
#End Region


End Class
