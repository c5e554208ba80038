' Turns a migration package into a batch folder of per-user work files and starts the console
' executable on a batch path. DoExtraction reads the form's controls, its migrationPack field and
' _ADLds, and works on the MP parameter it is given. It saves a master copy of the package with no
' selections. It then reloads that copy once per user, adds the one selection, and writes it
' beside a .dat stub of the user's settings. It returns the folder path, or an empty string on
' most failures. ExecuteMigrationConsole refuses an empty path, patches the console's config file
' and launches the console on the path it is given.
#Region " Imports "

Imports System.Threading
Imports Microsoft.Win32
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports System.IO
Imports System.Drawing
Imports System.Security.Cryptography

Imports System.Text
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Imports System.Configuration
Imports System.Collections.Generic
Imports Ellerix.TORRADORCommon.DomainObjects.MigrationType.ExchangeVersion


#End Region

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region " Alternate no window pick "

    Private Function DoExtraction(ByVal MP As MigrationPackage, ByVal SaveToPath As String, Optional ByVal MakeDir As Boolean = False, Optional ByVal AppendingToExistingBatch As Boolean = False) As String

        Const sBatchNameBase = "Batch - "
        ' Culture-formatted dates and times can hold characters such as slashes or colons that
        ' Windows forbids in file names, so each invalid character becomes an underscore. This
        ' keeps the name usable both as a folder name and as the directory batch object name.
        Dim bName = New StringBuilder(sBatchNameBase & Date.Now.ToShortDateString & "." & Date.Now.ToLongTimeString)
        For Each invalid As Char In IO.Path.GetInvalidFileNameChars()
            bName.Replace(invalid, "_"c)
        Next
        Dim directoryForBatch As String = String.Empty

        ' With MakeDir False the files go straight into SaveToPath, which is treated as an
        ' existing batch folder.
        If MakeDir Then
            directoryForBatch = SaveToPath & "\" & bName.ToString
        Else
            directoryForBatch = SaveToPath
        End If

        If MakeDir Then
            ' A folder left from an extraction with the same time-stamped name is deleted with all
            ' its contents, so the new batch starts empty.
            If Directory.Exists(directoryForBatch) Then Directory.Delete(directoryForBatch, True)
            Directory.CreateDirectory(directoryForBatch)
        End If


        Dim workQueue As New Queue(Of MigrationSelection)

        ' This pass alters each selection in place, collects server names and queues the
        ' selection. The per-user files are written later, after the master copy is saved.
        For Each selection As MigrationSelection In MP.MigrationSelections

            ' Copy the ROH settings to the migration selections so that such data
            ' is easily accessible from the migruns.

            If Me.cboSourceExchangeVersion.SelectedIndex > 1 AndAlso Me.chkUseROHforSource.Checked Then
                selection.SourceRecipient.UseROHForExchange = True
                selection.SourceRecipient.ROHSettings = Convert.ToBase64String(Encoding.Default.GetBytes(btnConfigureROHSource.Tag))
            End If
            If Me.cbotargetExchangeVersion.SelectedIndex > 0 AndAlso Me.chkUseROHforTarget.Checked Then
                selection.TargetRecipient.UseROHForExchange = True
                selection.TargetRecipient.ROHSettings = Convert.ToBase64String(Encoding.Default.GetBytes(btnConfigureROHTarget.Tag))
            End If


            ' To pre-warm the latency management cache, a list of all Exchange servers is needed.

            If migrationPack.IsOffice365BasedSource = False Then
                If Not MP.ExchangeServersForLatencyTests.Contains(selection.SourceRecipient.SourceServerName) Then
                    MP.ExchangeServersForLatencyTests.Add(selection.SourceRecipient.SourceServerName)
                End If
            End If


            ' Only ReadyForMigration and ReadyForRemigration selections add a target server, and
            ' each state adds a different server name. Any other state adds nothing.
            If migrationPack.IsOffice365BasedTarget = False Then
                If selection.MailboxMergeState = EnumAndConstant.MailboxState.ReadyForMigration AndAlso Not MP.ExchangeServersForLatencyTests.Contains(selection.TargetRecipient.TargetServerName) Then
                    MP.ExchangeServersForLatencyTests.Add(selection.TargetRecipient.TargetServerName)
                End If

                If selection.MailboxMergeState = EnumAndConstant.MailboxState.ReadyForRemigration AndAlso Not MP.ExchangeServersForLatencyTests.Contains(selection.TargetRecipient.TargetReprovisionServerName) Then
                    MP.ExchangeServersForLatencyTests.Add(selection.TargetRecipient.TargetReprovisionServerName)
                End If

            End If

            'For each selection, save it to a separate file.
            workQueue.Enqueue(selection)

        Next selection


        ' Store the orginal batch count in the Migration Package. This value will be used in PS Script execution 
        ' to correctly set the number of concurrent processing jobs to use. This way it will never change, even if 
        ' the orginal batch is resized by an Admin.

        MP.OriginalBatchCount = MP.MigrationSelections.Count

        If MP.IsOffice365BasedTarget AndAlso CType(HelperClass.ObtainAppSetting("EnableO365DirSyncAfterProvisioning", HelperClass.AppSettingType.TypeBoolean, "Control", False, ""), System.Boolean) Then
            MP.EnableO365DirSyncAfterProvisioning = True
        End If

        ' The master copy is saved with no selections, so each per-user package reloaded from it
        ' holds exactly the one selection added in the loop.
        MP.MigrationSelections.Clear()

        If migrationPack.IsDryRunMode = False AndAlso migrationPack.ADLDSSettings.ADLDSConnectionInfo.Enabled Then
            Try
                ' If the batch object cannot be created, BatchDN is left empty. Later steps check
                ' for an empty BatchDN, so the per-user directory updates and the member write are
                ' skipped, but extraction still goes on.
                MP.ADLDSSettings.ADLDS_BatchDN(False) = _ADLds.MakeBatchObject(migrationPack.ADLDSSettings, bName.ToString, workQueue.Count)
            Catch ex As Exception
                MP.ADLDSSettings.ADLDS_BatchDN(False) = String.Empty

                Try
                    FileIO.FileSystem.WriteAllText(String.Concat(My.Application.Info.DirectoryPath, "\UnhandledExceptions.txt"), String.Concat(Now.ToString("s"), " - ", ex.Message, ControlChars.NewLine, ex.StackTrace, ControlChars.NewLine & ControlChars.NewLine), True)
                Catch
                End Try

            End Try
        End If

        If HelperClass.ObtainAppSetting("UpdateMetricsToCloud", HelperClass.AppSettingType.TypeBoolean, "Control", False, "") Then
            Dim currentCursor = Cursor.Current
            Try
                Me.Cursor = Cursors.WaitCursor
                ' Batches no longer send migration completed metrics; that data
                ' is not in the package.

            Catch ex As Exception
                Try
                    FileIO.FileSystem.WriteAllText(String.Concat(My.Application.Info.DirectoryPath, "\cloudExceptions.txt"), String.Concat(Now.ToString("s"), " - ", ex.Message, ControlChars.NewLine, ex.StackTrace, ControlChars.NewLine & ControlChars.NewLine), True)
                Catch
                End Try
                MP.BatchInCloud = False
                migrationPack.BatchInCloud = False

                ' Throwing CloudError here happens before the main Try block, so it leaves
                ' DoExtraction with no per-user files written.
                If HelperClass.ObtainAppSetting("StopBatchOnCloudFail", HelperClass.AppSettingType.TypeBoolean, "Control", False, "") = True Then
                    ' we were told to abort the batch if the cloud is down.
                    Throw New CloudError
                End If

            Finally
                Me.Cursor = currentCursor
            End Try
        End If
        ' The master copy must be on disk before the loop, because the loop reloads it once per
        ' user.
        Dim masterCopyofMP = String.Empty
        If MakeDir Then
            'write the master.dat file,  we need at least the one server in this file, since when migconsole launches it
            'will need a server.  save this master file to the folder.
            If File.Exists(directoryForBatch & "\Master.dat") Then
                File.Delete(directoryForBatch & "\Master.dat")
            End If
            ' masterCopyofMP points into the batch folder only when MakeDir is True. The per-user
            ' loop reloads the package from this path.
            masterCopyofMP = directoryForBatch & "\Master.dat"
        Else
            ' An existing folder keeps its Master.dat, so the package is saved to a temporary copy,
            ' deleted when the per-user step ends.
            masterCopyofMP = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dat")
        End If
        ' This saves the package after its selections were cleared, so the saved copy holds none.
        MP.SaveToFile(masterCopyofMP)

        ' A failure to save or copy the script file is logged and extraction goes on. File.Copy
        ' does not overwrite, so a folder that already holds the .sdf file ends up in this catch.
        Dim scriptFile = ScriptPickerControl.PersistedStorageFileLocation
        ' Make sure the file exists

        Try
            If Not File.Exists(scriptFile) Then
                ' It doesn't exist, so save the scripts to it.
                ScriptPickerControl.SaveScripts()

            End If
            ' Now copy it over 
            File.Copy(scriptFile, directoryForBatch & "\" & Path.ChangeExtension(ScriptPickerControl.PersistedStorageFilename, "sdf"))
        Catch ex As Exception
            ' write error message to file.
            File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - Current Method: FormMigrationLight.DoExtraction" & ControlChars.NewLine & ControlChars.Tab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
        End Try

        ' write the console.dat file

        If MakeDir Then
            ' FileProps reads any existing console.dat first, so other keys in it survive and only
            ' these two are set.
            Using cons = New FileProps(directoryForBatch & "\console.dat", False)
                cons.GetDatafromFile(False)
                cons.SetProp("UseBackgroundMigrator", MP.UseBackgroundMigrator)
                cons.SetProp("AutoStartStageTwo", chkAutoStartStageTwo.Checked)
                cons.WriteDataToFIle()
            End Using
        End If

        ' Dropping MP here means every later use of MP is a fresh copy loaded from masterCopyofMP.
        MP = Nothing
        ' The progress bar advances by one per dequeued user, so its maximum is the queue length.
        pbjobstart.Maximum = workQueue.Count

        Dim SyncMap As DataSet = Nothing

        If File.Exists(SaveToPath & "\MatchUserData\" & migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml") Then
            Try
                SyncMap = EllerixADHelperClass.LoadSynchTable(SaveToPath & "\MatchUserData\" & migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID & ".xml")
            Catch ex As Exception
                Call EllerixADHelperClass.MakeSynchTable(SyncMap, migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID, False)
            End Try
        Else
            Call EllerixADHelperClass.MakeSynchTable(SyncMap, migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID, False)
        End If


        ' Collects the directory DN of each user whose update succeeds, for the single member
        ' write on the batch object after the loop.
        Dim UserADLDSObjects As New List(Of String)

        Dim AllowableFailedMailboxCount As Integer = 0

        ' The O365 threshold applies when either side is Exchange2010Online. Otherwise the general
        ' threshold is read.
        If migrationPack.MigrationType.SourceExchangeVersion = Exchange2010Online OrElse migrationPack.MigrationType.TargetExchangeVersion = Exchange2010Online Then
            AllowableFailedMailboxCount = CType(HelperClass.ObtainAppSetting("FailedMailboxRestartThresholdO365", HelperClass.AppSettingType.TypeInteger, "Control", False, ""), Integer)
        Else
            AllowableFailedMailboxCount = CType(HelperClass.ObtainAppSetting("FailedMailboxRestartThreshold", HelperClass.AppSettingType.TypeInteger, "Control", False, ""), Integer)
        End If

        Try
            ' write stub .dat files, for now
            Do While workQueue.Count <> 0
                Dim selection = workQueue.Dequeue
                Dim source = selection.SourceRecipient
                ' The key joins two 8-digit hex hashes into 16 characters. For example, hashes
                ' 0x1A2B3C4D and 0x00000FFF give 1A2B3C4D00000FFF, and a negative hash such as -1
                ' gives FFFFFFFF. Users with the same display name and SMTP address get the same
                ' key and share files.
                Dim batchKey = source.DisplayName.GetHashCode.ToString("X8") & source.PrimarySmtp(False).GetHashCode.ToString("X8")
                ' VIP users get a leading "!" so their files can be told apart by name.
                If source.IsVIPUser Then
                    batchKey = "!" & batchKey
                End If

                ' This stub is rewritten on each extraction, even when the user's package below is
                ' not, for example while a .Processing file exists.
                Using user = New FileProps(directoryForBatch & "\" & batchKey & ".dat", False)
                    user.GetDatafromFile(False)
                    user.SetProp("SourceServer", source.SourceServerName)
                    user.SetProp("Is2010Target", selection.TargetRecipient.Is2010OrHigherTarget)
                    user.SetProp("displayname", source.DisplayName)
                    user.SetProp("SourceMailboxStore", source.SourceMailStore)
                    user.SetProp("smtp", source.PrimarySmtp(False))

                    ' When TargetServerName is empty, the reprovision server is used instead. This
                    ' matches the ReadyForRemigration case in the server collection above.
                    If selection.TargetRecipient.TargetServerName = String.Empty Then
                        user.SetProp("TargetExchServer", selection.TargetRecipient.TargetReprovisionServerName)
                    Else
                        user.SetProp("TargetExchServer", selection.TargetRecipient.TargetServerName)
                    End If

                    If selection.TargetRecipient.Is2010OrHigherTarget Then
                        user.SetProp("CasServer", selection.TargetRecipient.CASServer.ServerName)
                    End If

                    user.SetProp("TargetMailboxStore", selection.TargetRecipient.TargetMailStore)
                    user.SetProp("FailedMailboxRestartThreshold", AllowableFailedMailboxCount)
                    ' The restart count starts at zero on every extraction, even for a user
                    ' already in the folder.
                    user.SetProp("FailedMailboxRestartCount", 0)
                    user.WriteDataToFIle()
                End Using

                MP = Nothing
                ' Reloading gives each user a clean package, so selections from earlier loop
                ' passes never build up in it.
                MP = MigrationPackage.LoadFromFile(masterCopyofMP)
                MP.MigrationSelections.Add(selection)

                If migrationPack.IsDryRunMode = False AndAlso MP.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso MP.ADLDSSettings.ADLDS_BatchDN(False) <> String.Empty Then
                    Try
                        selection.SourceRecipient.UserADLDSObjectDNPath = _ADLds.UpdateMigrationSelection(MP.ADLDSSettings, selection, MP, False, "", "")
                        UserADLDSObjects.Add(selection.SourceRecipient.UserADLDSObjectDNPath)
                    Catch ex As Exception
                        selection.SourceRecipient.UserADLDSObjectDNPath = String.Empty

                        Try
                            FileIO.FileSystem.WriteAllText(String.Concat(My.Application.Info.DirectoryPath, "\UnhandledExceptions.txt"), String.Concat(Now.ToString("s"), " - ", ex.Message, ControlChars.NewLine, ex.StackTrace, ControlChars.NewLine & ControlChars.NewLine), True)
                        Catch
                        End Try

                    End Try
                End If

                Try
                    ' A new user gets a .mp file, or a .TEMP file when appending. A user who
                    ' already has a .mp file is handled in the Else branch below.
                    If Directory.GetFiles(directoryForBatch, batchKey & ".mp", SearchOption.TopDirectoryOnly).Length = 0 Then
                        If Not AppendingToExistingBatch Then

                            MP.SaveToFile(directoryForBatch & "\" & batchKey & ".mp")
                        Else
                            'force this save to a temp file, rename it later so as to not choose this file as a selection
                            MP.SaveToFile(directoryForBatch & "\" & batchKey & ".TEMP")
                        End If

                    Else
                        Dim migrunFiles As New List(Of String)
                        migrunFiles.AddRange(Directory.GetFiles(directoryForBatch, batchKey & ".*", SearchOption.TopDirectoryOnly))
                        Dim safeToStartMRChain = True

                        If migrunFiles.Count <> 0 Then
                            For Each otherFile In migrunFiles
                                ' The test is case-sensitive. One .Processing file for this key
                                ' blocks the whole user, so no rename or new package is written
                                ' for them.
                                If otherFile.EndsWith(".Processing") Then
                                    safeToStartMRChain = False
                                End If
                            Next
                        End If

                        If safeToStartMRChain Then
                            For Each otherFile In migrunFiles
                                ' Files ending .txt, .dat or .TEMP (any case) are kept. Every
                                ' other file for this key, such as the old .mp, is renamed aside
                                ' so the fresh package can take its place.
                                If Not otherFile.EndsWith(".txt", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                    Not otherFile.EndsWith(".Dat", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                                    Not otherFile.EndsWith(".TEMP", StringComparison.InvariantCultureIgnoreCase) Then
                                    Try
                                        System.IO.File.Move(otherFile, Path.ChangeExtension(otherFile, "Reselected"))
                                    Catch ex As Exception
                                        Try
                                            'If we get an exception trying change the extension, then try
                                            'tickcount methodology instead
                                            System.IO.File.Move(otherFile, Path.ChangeExtension(otherFile, DateTime.Now.Ticks.ToString() & ".Reselected"))
                                        Catch
                                        End Try

                                    End Try
                                End If
                            Next

                            If Not AppendingToExistingBatch Then
                                MP.SaveToFile(directoryForBatch & "\" & batchKey & ".mp")
                            Else
                                'force this save to a temp file, rename it later so as to not choose this file as a selection
                                MP.SaveToFile(directoryForBatch & "\" & batchKey & ".TEMP")
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' A failure for one user is logged and the loop moves on to the next user.
                    My.Application.Log.WriteEntry("Could not write the user " & source.DisplayName & " to the work queue." & ControlChars.NewLine & ex.ToString)
                End Try

                Try
                    ' Progress bar errors are ignored so they cannot stop the extraction.
                    pbjobstart.Value = pbjobstart.Value + 1
                    pbjobstart.Refresh()
                Catch ex As Exception

                End Try

            Loop

            ' This runs once after the loop, with MP holding the last user's package, whose
            ' directory settings come from the master copy.
            If migrationPack.IsDryRunMode = False AndAlso MP.ADLDSSettings.ADLDSConnectionInfo.Enabled AndAlso MP.ADLDSSettings.ADLDS_BatchDN(False) <> String.Empty Then
                Try
                    Dim batchObject As System.DirectoryServices.DirectoryEntry = EllerixADHelperClass.EllerixADHelper.GetAdObject(MP.ADLDSSettings.ADLDS_BatchDN(True), MP.ADLDSSettings.ADLDSConnectionInfo.Domain, MP.ADLDSSettings.ADLDSConnectionInfo.UserName, MP.ADLDSSettings.ADLDSConnectionInfo.Password, False, False, Nothing)

                    If Not batchObject Is Nothing Then
                        Try
                            ' All collected DNs are written to the batch object's member attribute
                            ' in one call.
                            Call EllerixADHelperClass.SetProp(batchObject, "member", UserADLDSObjects.ToArray(), True)
                        Finally
                            batchObject.Close()
                            batchObject.Dispose()
                        End Try
                    End If
                Catch ex As Exception
                    Try
                        FileIO.FileSystem.WriteAllText(String.Concat(My.Application.Info.DirectoryPath, "\UnhandledExceptions.txt"), String.Concat(Now.ToString("s"), " - ", ex.Message, ControlChars.NewLine, ex.StackTrace, ControlChars.NewLine & ControlChars.NewLine), True)
                    Catch
                    End Try
                End Try
            End If

            If AppendingToExistingBatch Then
                'at this point we can rename the temps to correct mp file since the selection queue has been handled
                Dim tempSelections As New List(Of String)
                ' Every *.TEMP file in the folder is renamed, including any left by earlier runs.
                ' If a matching .mp already exists the move throws, and the outer catch then
                ' returns an empty string.
                tempSelections.AddRange(Directory.GetFiles(directoryForBatch, "*.TEMP", SearchOption.TopDirectoryOnly))
                For Each otherFile In tempSelections
                    System.IO.File.Move(otherFile, Path.ChangeExtension(otherFile, ".mp"))
                Next
            End If

        Catch inopEx As InvalidOperationException
        Catch ex As Exception
            Return String.Empty
        Finally
            ' Only the temporary copy is deleted. With MakeDir True the file is Master.dat inside
            ' the batch folder and stays there.
            If Not MakeDir Then File.Delete(masterCopyofMP)
        End Try

        Return directoryForBatch

    End Function
#End Region

#Region "Exchange 5.5"


    ''' <summary>
    ''' Only relabels two controls for Exchange 5.5. Validation itself is not changed here.
    ''' </summary>
    Private Sub DoExchange55UIMods()
        lblSourceValidate.Text = "Please wait, validating server, Exchange configuration, and credentials"
        lblActiveDirectoryCredentials.Text = "exchange 5.5 LDAP credentials"

    End Sub
#End Region

    Private Sub UpdateMigConsoleSPN()
        Dim migrationConsoleExeConfigPath As String = My.Application.Info.DirectoryPath & "\MigConsole.exe.config"
        Dim MigConsoleExeConfigText As String

        If File.Exists(migrationConsoleExeConfigPath) Then
            MigConsoleExeConfigText = System.IO.File.ReadAllText(migrationConsoleExeConfigPath)
            ' The placeholder is replaced once and the file rewritten. Later calls find no
            ' placeholder and leave the file alone.
            If MigConsoleExeConfigText.Contains("Service/HostName") Then
                MigConsoleExeConfigText = MigConsoleExeConfigText.Replace("Service/HostName", EnumAndConstant.MigConsoleWCFSPN)
                System.IO.File.WriteAllText(migrationConsoleExeConfigPath, MigConsoleExeConfigText)
            End If
        End If

    End Sub

    Private Sub ExecuteMigrationConsole(ByVal migrationPackagePath As String, Optional ByVal WinStyle As ProcessWindowStyle = ProcessWindowStyle.Maximized)

        ' DoExtraction returns an empty string on failure, and this check stops the console from
        ' being started with no path.
        If migrationPackagePath = String.Empty Then
            Throw New System.Exception("Missing migration package path. Please check for errors and try again.")
        End If
        Try
            ' A failure to patch the console's config does not stop the launch.
            UpdateMigConsoleSPN()
        Catch ex As Exception

        End Try
        Dim myProcess As New System.Diagnostics.Process
        With myProcess.StartInfo
            ' The path is quoted so spaces in it survive. A path P becomes the single argument
            ' $$="P".
            .Arguments = "$$=" & Chr(34) + migrationPackagePath + Chr(34)
            .ErrorDialog = False
            ' The executable is looked for next to this application, not on the system path.
            .FileName = Path.Combine(Application.StartupPath, "MigConsole.exe")
            .LoadUserProfile = True
            .UseShellExecute = True
            .WindowStyle = WinStyle
        End With
        ' The caller's thread is blocked for 7.5 seconds after the start. On the UI thread, the
        ' form does not respond during that time.
        myProcess.Start()
        'now pause for a few seconds, to give our console a chance to lay claim to the lock....
        Thread.Sleep(7500)
    End Sub


End Class
