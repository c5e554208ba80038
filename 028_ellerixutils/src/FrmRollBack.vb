' Lets a user connect to a directory server, list migrated mailboxes that can be rolled back, and
' roll back the selected ones while logging each step. The creds2000 path checks the server, opens
' a connection, and searches on a BackgroundWorker that reports progress codes to the UI thread.
' The creds55 path connects without that check and searches on the UI thread. Both searches
' replace the shared _DomainInfo and _RBClass fields, which the rollback handler needs, so a
' search must succeed before any rollback. _Selections is filled by both list views, and Lg keeps
' growing for the life of the form.
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.EllerixADHelperClass
Imports System.IO
Imports System.DirectoryServices
Imports System.Security.Authentication
Imports System.DirectoryServices.ActiveDirectory
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.Components
Public Class FrmRollBack
    Private _DomainInfo As EllerixDomainController = Nothing 'hold reference to source domain
    Private _RBClass As ellerix.utils.rollback = Nothing 'stores reference to migration class executor
    Private _Selections As Infragistics.Win.UltraWinListView.UltraListViewSelectedItemsCollection = Nothing
    Private Lg As ArrayList = Nothing
    Private MixedModeUnlocked As Boolean = False
    Private Logname As String = String.Empty
    Private Logname55 As String = String.Empty
    ''' <summary>
    ''' Win32 LoadLibrary import, for loading a DLL by file name before its first use, as described
    ''' in the note in the Load handler.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("kernel32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Unicode, SetLastError:=True)> _
Public Shared Function LoadLibrary(ByVal libFilename As String) As IntPtr
    End Function
    ''' <summary>
    ''' Runs on every close request, including the one raised by Application.Exit from the Close
    ''' menu item.
    ''' </summary>
    Private Sub FrmRollBack_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    End Sub
    ''' <summary>
    ''' Sets up the log buffer, the branded title text and icon, and the mixed-mode switch before
    ''' any search can run.
    ''' </summary>
    Private Sub FrmRollBack_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lg = New ArrayList
        'NOTE: IF YOUR VM IS ON A CONSOLE AND YOU GET A DLL not found exception, run this line: LoadLibrary("Migration.ActiveDirectoryObjectManagement.dll")
        Me.Text = String.Format(Me.Text, EnumAndConstant.CompnayName(My.Application.IsOem))
        lbltitle.Text = String.Format(lbltitle.Text, EnumAndConstant.CompnayName(My.Application.IsOem))
        If My.Application.IsOem = True Then
            Me.Icon = My.Resources.NP_Icon
        End If
        ' When the MixedMode55RollBackEnabled setting equals 1, the flag is later passed to
        ' Locate55MailboxesForRollBack and the warning label is hidden. Any other value keeps the
        ' default of False.
        If HelperClass.ObtainAppSetting("MixedMode55RollBackEnabled") = 1 Then
            MixedModeUnlocked = True
            lblmixedmodewarning.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread after DoWork returns. The results group is enabled only if case 12 of
    ''' ProgressChanged added at least one item.
    ''' </summary>
    Private Sub BGW_FindMailboxes_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW_FindMailboxes.RunWorkerCompleted
        If Me.RollBackObjects.Items.Count <> 0 Then
            Me.GBMain_Items.Enabled = True
            SB.Panels("objectcount").Text = "Found " & RollBackObjects.Items.Count.ToString & " objects"
            SB.Panels("status").Text = ""
        Else
            Me.GBMain_Items.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Runs off the UI thread, so every UI change goes through ReportProgress. Code 2 marks the
    ''' start, 11 carries status text, 12 carries the result list, 99 carries an error message, and
    ''' 1 always comes last from the Finally block.
    ''' </summary>
    Private Sub BGW_FindMailboxes_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW_FindMailboxes.DoWork

        Try
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(2)
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(11, "Searching for migrated mailboxes...")
            ' Passes the worker itself as the last argument, along with the alternate-namespace
            ' check box state and the icon for the result rows.
            Dim res As ArrayList = _RBClass.LocateMailboxesForRollBack(_DomainInfo, My.Resources.UserIcon1, ChkResolveAltRecipNameSpace.Checked, sender)
            ' A Nothing result reports nothing, so the status text keeps its previous value and
            ' the list stays empty.
            If res IsNot Nothing Then
                If res.Count <> 0 Then
                    DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(12, res)
                Else
                    DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(11, "No objects found for rollback")
                End If
            End If
        Catch ex As System.Security.Authentication.AuthenticationException
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(99, "Error locating mailboxes for rollback. " & ex.Message)

        Catch ex As Exception
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(99, "Error locating mailboxes for rollback. " & ex.Message)
        Finally
            DirectCast(sender, System.ComponentModel.BackgroundWorker).ReportProgress(1)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call from DoWork. Cases 1 and 2 leave the
    ''' handler at once, and 11, 12 and 99 fall out of the Select.
    ''' </summary>
    Private Sub BGW_FindMailboxes_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGW_FindMailboxes.ProgressChanged
        Select Case e.ProgressPercentage
            ' Final code: restores the credentials panel, the cursor and the search button,
            ' whether the search succeeded or failed.
            Case 1
                Me.RollBackObjects.EndUpdate()
                creds2000.EnableMe(True)
                Me.Cursor = Cursors.Default
                Me.CmdSearchFormItems.Enabled = True
                Exit Sub
            Case 2
                Me.Cursor = Cursors.WaitCursor
                Me.CmdSearchFormItems.Enabled = False
                Exit Sub
            Case 11
                SB.Panels("status").Text = e.UserState.ToString
            Case 12
                Me.RollBackObjects.BeginUpdate()
                ' UserState is the ArrayList from DoWork. ToArray with the item type gives a typed
                ' array that AddRange accepts in one call.
                Me.RollBackObjects.Items.AddRange(e.UserState.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)))
                Me.RollBackObjects.EndUpdate()
            Case 99
                MsgBox(e.UserState)
                SB.Panels("status").Text = String.Empty
        End Select
    End Sub
    ''' <summary>
    ''' Clears both lists and both result groups, verifies and opens a connection, then starts the
    ''' background search. Each failure shows a message and re-enables the credentials panel before
    ''' leaving.
    ''' </summary>
    Private Sub CmdSearchFormItems_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSearchFormItems.Click
        SB.Panels("status").Text = ""
        SB.Panels("objectcount").Text = ""

        ' A user name or password that is blank after trimming stops here, before any network call
        ' is made.
        If creds2000.CurrentCredential.Password.Trim = String.Empty OrElse creds2000.CurrentCredential.Username.Trim = String.Empty OrElse creds2000.CurrentCredential.Password = String.Empty Then
            MsgBox("You must provide a value for Domain controller, user name, and domain in order to continue", MsgBoxStyle.Information, "Missing required information")
            Exit Sub
        End If
        ' Both lists are cleared because both share _DomainInfo and _RBClass, which this search
        ' replaces.
        _DomainInfo = Nothing
        Me.GBMain_Items.Enabled = False
        Me.GBMain_Items55.Enabled = False
        RollBackObjects.Items.Clear()
        RollBackObjects55.Items.Clear()
        creds2000.EnableMe(False)
        'Check the DC we're connecting too
        If EllerixDomainController.IsAdBasedLdapServer(creds2000.CurrentCredential.Server, 389, creds2000.CurrentCredential.UsernameWoDomain, creds2000.CurrentCredential.Domain, creds2000.CurrentCredential.Password, False) = False Then
            MsgBox(EnumAndConstant.ValidationChecked, MsgBoxStyle.Information, "DC failed checks")
            creds2000.EnableMe(True)
            Exit Sub
        End If
        'Define a variable to hold the return object
        Dim dmCtrl As Ellerix.TORRADORCommon.DomainObjects.EllerixDomainController = Nothing
        Try
            ' Kept disabled while connecting. Every failure branch below turns it back on, but on
            ' success it stays off until a list selection enables it again.
            Me.CmdRollBackSelected.Enabled = False
            ' Uses the user name without its domain part plus the separate domain, unlike the
            ' creds55 path, which sends the full user name and an empty domain.
            dmCtrl = New EllerixDomainController(creds2000.CurrentCredential.Server, "389", creds2000.CurrentCredential.UsernameWoDomain, creds2000.CurrentCredential.Domain, creds2000.CurrentCredential.Password, False, False, False)
        Catch ex As System.DirectoryServices.ActiveDirectory.ActiveDirectoryObjectNotFoundException
            MsgBox("The supplied Domain Controller does not appear to be valid, is unreachable, or unavailable.  Please check that this workstation can reach the Domain Controller supplied.")
            creds2000.EnableMe(True)
            Me.CmdRollBackSelected.Enabled = True
            Exit Sub
        Catch ex As System.Security.Authentication.AuthenticationException
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again." & vbCrLf & ex.Message)
            creds2000.EnableMe(True)
            Me.CmdRollBackSelected.Enabled = True
            Exit Sub
        Catch ex As Exception
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again." & vbCrLf & ex.ToString)
            creds2000.EnableMe(True)
            Me.CmdRollBackSelected.Enabled = True
            Exit Sub
        End Try

        'Make sure that neither dmCtrl vars are nothing
        If dmCtrl Is Nothing Then
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again.")
            creds2000.EnableMe(True)
            Me.CmdRollBackSelected.Enabled = True
            Exit Sub
        End If
        ' Stored only after the Nothing check, so _DomainInfo is set to a connected controller or
        ' left as Nothing from above.
        _DomainInfo = dmCtrl
        Try
            _RBClass = New ellerix.utils.rollback
        Catch ex As Exception
            MsgBox("Error locating required class. The error reported was: " & ex.ToString)
            creds2000.EnableMe(True)
            Exit Sub
        End Try
        ' If a previous search is still running, no new search starts. The lists stay cleared and
        ' the inputs are unlocked again.
        If Me.BGW_FindMailboxes.IsBusy = False Then
            Me.BGW_FindMailboxes.RunWorkerAsync()
        Else
            creds2000.EnableMe(True)
            Me.CmdRollBackSelected.Enabled = True
        End If


    End Sub

    ''' <summary>
    ''' Shared by both list views. The last selection change in either list decides which items
    ''' CmdRollBackSelected_Click processes.
    ''' </summary>
    Private Sub RollBackObjects_ItemSelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles RollBackObjects.ItemSelectionChanged
        _Selections = Nothing
        If e.SelectedItems Is Nothing OrElse e.SelectedItems.Count = 0 Then
            Me.CmdRollBackSelected.Enabled = False
            Exit Sub
        End If
        'Save the current selections
        _Selections = e.SelectedItems
        If e.SelectedItems.Count <> 0 Then
            Me.CmdRollBackSelected.Enabled = True
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Rolls back each selected item with the rollback method matching its Type sub-item, logs
    ''' every step to Lg, and afterwards removes successful items from the list and writes the log
    ''' file. It relies on _RBClass and _DomainInfo from the last successful search.
    ''' </summary>
    Private Sub CmdRollBackSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRollBackSelected.Click
        If _Selections IsNot Nothing Then
            If MsgBox("Are you sure you want to Roll Back the " & _Selections.Count.ToString & " mailboxes?", MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.No Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                Me.Refresh()
                ' Enabled before any work, so the log can be opened once BuildLogFile has written
                ' it at the end of this handler.
                Me.CmdViewLog.Enabled = True
                Dim rolledBackItems As New ArrayList
                ' Slashes and colons from the current date-time text become underscores so the
                ' text is valid in a file name, for example 12:30:45 becomes 12_30_45.
                Logname = Date.Now.ToString.Replace("/", "_").Replace(":", "_") & ".2xRollbacklog.txt"
                Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " " & Date.Now.ToLongTimeString & " - Starting rollback of " & _Selections.Count.ToString & " mailboxes at " & Date.Now.ToString)
                ' The bar maximum equals the number of selected items, and the bar gains one per
                ' item, so it is full when the loop ends.
                Me.SB.Panels("PB").ProgressBarInfo.Maximum = _Selections.Count
                Me.SB.Panels("PB").ProgressBarInfo.Value = 0
                Me.SB.Panels("PB").Visible = True
                Dim nextPumpAt As Integer = 25
                ' Successful items are only collected here. They are removed after the loop, so
                ' the selection collection is not changed while it is being enumerated.
                For Each ls As Infragistics.Win.UltraWinListView.UltraListViewItem In _Selections
                    Try
                        Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " - Starting rollback of mailbox " & ls.Text & " - " & ls.Key)
                        Me.SB.Panels("objectcount").Text = "Rolling back " & ls.Text
                        Me.SB.Refresh()
                        ' The Type sub-item picks the method. InterOrg calls RollbackAccount,
                        ' BackupMailboxUser calls RollBackBackupMailboxUser, and any other value
                        ' calls RollbackIntraOrgAccount. The last two also receive the item Tag.
                        If ls.SubItems("Type").Value = "InterOrg" Then
                            If _RBClass.RollbackAccount(_DomainInfo, EllerixADHelper.GetAdObject("LDAP://" & _DomainInfo.DomainControllerName & "/" & ls.Key, _DomainInfo.Domain, _DomainInfo.UserName, _DomainInfo.Password, False, False, Nothing), Lg) = True Then
                                Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " - Completed rollback of mailbox " & ls.Text & " - " & ls.Key)
                                rolledBackItems.Add(ls)
                            End If
                        ElseIf ls.SubItems("Type").Value = "BackupMailboxUser" Then
                            If _RBClass.RollBackBackupMailboxUser(_DomainInfo, EllerixADHelper.GetAdObject("LDAP://" & _DomainInfo.DomainControllerName & "/" & ls.Key, _DomainInfo.Domain, _DomainInfo.UserName, _DomainInfo.Password, False, False, Nothing), Lg, ls.Tag) = True Then
                                Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " - Completed rollback of mailbox " & ls.Text & " - " & ls.Key)
                                rolledBackItems.Add(ls)
                            End If
                            Me.Refresh()
                        Else
                            If _RBClass.RollbackIntraOrgAccount(_DomainInfo, EllerixADHelper.GetAdObject("LDAP://" & _DomainInfo.DomainControllerName & "/" & ls.Key, _DomainInfo.Domain, _DomainInfo.UserName, _DomainInfo.Password, False, False, Nothing), Lg, ls.Tag) = True Then
                                Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " - Completed rollback of mailbox " & ls.Text & " - " & ls.Key)
                                rolledBackItems.Add(ls)
                            End If
                        End If
                    Catch ex As Exception
                        Lg.Add(Date.Now.ToLongDateString & " " & Date.Now.ToLongTimeString & " - Error during rollback of mailbox " & ls.Text & vbCrLf & ex.ToString)
                        ls.Appearance.BackColor = Color.Salmon
                    End Try
                    SB.Panels("PB").ProgressBarInfo.Value = SB.Panels("PB").ProgressBarInfo.Value + 1
                    ' nextPumpAt starts at 25 and doubles after each pump, so DoEvents runs after item 25,
                    ' 50, 100, 200 and so on. Long runs stay responsive while short runs skip the
                    ' pumping. Pumping also lets queued clicks on this form run mid-loop.
                    If nextPumpAt <= SB.Panels("PB").ProgressBarInfo.Value Then
                        My.Application.DoEvents()
                        nextPumpAt = nextPumpAt * 2
                    End If
                Next

                ' Successful items are removed inside BeginUpdate and EndUpdate, so the list
                ' repaints once at the end rather than after each removal.
                If rolledBackItems.Count <> 0 Then
                    'Remove the list items
                    Try
                        Me.RollBackObjects.BeginUpdate()
                        For j As Integer = 0 To rolledBackItems.Count - 1
                            ' The counter shown is zero-based, so the first removal shows Updating
                            ' view 0.
                            Me.SB.Panels("status").Text = "Updating view " & j.ToString
                            Me.SB.Refresh()
                            Me.RollBackObjects.Items.Remove(rolledBackItems(j))
                        Next
                        Me.SB.Panels("status").Text = "Rollback completed, see log for details"
                        Me.RollBackObjects.EndUpdate()
                    Catch ex As Exception
                        Me.RollBackObjects.EndUpdate()
                        Me.SB.Panels("status").Text = "Rollback completed, see log for details"
                    End Try
                Else
                    Me.SB.Panels("status").Text = "Rollback completed with errors, see log for details"
                End If
            End If

        End If
        ' Also reached when _Selections is Nothing. In that case no rollback ran, and the log
        ' write uses whatever Logname last held.
        Me.SB.Panels("PB").Visible = False
        ' Writes every line in Lg, not only this run's lines. Lg is never cleared here, so each
        ' new log file repeats the earlier entries.
        Me.BuildLogFile(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & Logname, Lg)
        ' The count is read after removals, so it shows the items still waiting for rollback.
        SB.Panels("objectcount").Text = "Found " & Me.RollBackObjects.Items.Count & " objects"
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Opens the log from the latest rollback in this session. Before any rollback, Logname is
    ''' empty, so the path names the folder itself.
    ''' </summary>
    Private Sub CmdViewLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdViewLog.Click
        If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & Logname) = True Then
            Try
                ' Process.Start on a file path opens it with the program associated with .txt
                ' files.
                Process.Start(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & Logname)
            Catch ex As Exception
                MsgBox("Could not display log file" & vbCrLf & ex.ToString, MsgBoxStyle.Information, "View log file")
            End Try
        Else
            MsgBox("No logs to view!", MsgBoxStyle.Exclamation, "No logs")
        End If
    End Sub
    ''' <summary>
    ''' Appends to FileName and creates it and its folder if needed. Returns False for a Nothing or
    ''' empty list, or for any write failure. Nothing is reported to the
    ''' user.
    ''' </summary>
    Private Function BuildLogFile(ByVal FileName As String, ByVal logs As ArrayList) As Boolean
        Try
            If logs IsNot Nothing Then
                If logs.Count <> 0 Then
                    ' CreateDirectory does nothing when the folder already exists, so repeated
                    ' runs are fine.
                    Directory.CreateDirectory(Path.GetDirectoryName(FileName))
                    ' The True argument appends to an existing file instead of replacing it.
                    Using sw As New StreamWriter(FileName, True)
                        For Each i As String In logs
                            sw.WriteLine(i)
                        Next
                    End Using
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Connects with the creds55 values and searches on the UI thread, so the form does not repaint
    ''' until Locate55MailboxesForRollBack returns. There is no background worker and no port check
    ''' on this path.
    ''' </summary>
    Private Sub cmdsearchformitems55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsearchformitems55.Click
        'Make sure that all text boxes on the form are populated with something in order to continue
        'Check to see if both text boxes are populated
        If creds55.CurrentCredential.Server.Trim = String.Empty OrElse creds55.CurrentCredential.Username.Trim = String.Empty OrElse creds55.CurrentCredential.Password = String.Empty Then
            MsgBox("You must provide a value for server name, user name, and domain in order to continue", MsgBoxStyle.Information, "Missing required information")
            Exit Sub
        End If
        ' Both lists and both groups are reset, as in the other search, because the shared
        ' connection and rollback objects are about to be replaced.
        _DomainInfo = Nothing
        Me.GBMain_Items55.Enabled = False
        Me.GBMain_Items.Enabled = False
        RollBackObjects55.Items.Clear()
        RollBackObjects.Items.Clear()
        creds55.EnableMe(False)
        'Define a variable to hold the return object
        Dim dmCtrl As Ellerix.TORRADORCommon.DomainObjects.EllerixDomainController = Nothing
        Try
            ' Sends the full user name with an empty domain, and passes True as the seventh
            ' argument where the creds2000 path passes False.
            dmCtrl = New EllerixDomainController(creds55.CurrentCredential.Server, "389", creds55.CurrentCredential.Username, "", creds55.CurrentCredential.Password, False, True, False)
        Catch ex As System.DirectoryServices.ActiveDirectory.ActiveDirectoryObjectNotFoundException
            MsgBox("The supplied Exchange server does not appear to be valid, is unreachable, or unavailable.  Please check that this workstation can reach the server supplied.")
            creds55.EnableMe(True)
            Exit Sub
        Catch ex As System.Security.Authentication.AuthenticationException
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again." & vbCrLf & ex.Message)
            creds55.EnableMe(True)
            Exit Sub
        Catch ex As Exception
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again." & vbCrLf & ex.ToString)
            creds55.EnableMe(True)
            Exit Sub
        End Try
        'Make sure that neither dmCtrl vars are nothing
        If dmCtrl Is Nothing Then
            MsgBox("Could not connect using the values you provided. Please check the server name, user name, domain, and password and try again.")
            creds55.EnableMe(True)
            Exit Sub
        End If
        _DomainInfo = dmCtrl
        Try
            _RBClass = New ellerix.utils.rollback
        Catch ex As Exception
            MsgBox("Error locating required class. The error reported was: " & ex.ToString)
            creds55.EnableMe(True)
            Exit Sub
        End Try
        Try
            SB.Panels("objectcount").Text = "Searching for migrated mailboxes..."
            ' MixedModeUnlocked carries the app setting read at load into the search.
            Dim res As ArrayList = _RBClass.Locate55MailboxesForRollBack(_DomainInfo, My.Resources.UserIcon1, MixedModeUnlocked)
            If res IsNot Nothing Then
                If res.Count <> 0 Then
                    Me.RollBackObjects55.BeginUpdate()
                    Me.RollBackObjects55.Items.AddRange(res.ToArray(GetType(Infragistics.Win.UltraWinListView.UltraListViewItem)))
                    Me.RollBackObjects55.EndUpdate()
                Else
                    SB.Panels("objectcount").Text = "No objects found for rollback"
                End If
            End If
            'Enable the list view if objects are present
            If RollBackObjects55.Items.Count <> 0 Then
                Me.GBMain_Items55.Enabled = True
                SB.Panels("objectcount").Text = "Found " & RollBackObjects55.Items.Count.ToString & " objects"
            Else
                Me.GBMain_Items55.Enabled = False
            End If
        Catch ex As System.Security.Authentication.AuthenticationException
            MsgBox("Error locating mailboxes for rollback. " & ex.Message)
            SB.Panels("status").Text = String.Empty
        Catch ex As Exception
            MsgBox("Error locating mailboxes for rollback. " & ex.ToString)
            SB.Panels("status").Text = String.Empty
        Finally
            Me.RollBackObjects55.EndUpdate()
            creds55.EnableMe(True)
        End Try
    End Sub


    Private Sub RollBackObjects55_ItemActivated(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemActivatedEventArgs) Handles RollBackObjects55.ItemActivated

    End Sub

    ''' <summary>
    ''' Like the other list's handler, but it drives CmdRollBackSelected55. It also overwrites the
    ''' shared _Selections, so the last list touched wins.
    ''' </summary>
    Private Sub RollBackObjects55_ItemSelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles RollBackObjects55.ItemSelectionChanged
        _Selections = Nothing
        If e.SelectedItems Is Nothing OrElse e.SelectedItems.Count = 0 Then
            Me.CmdRollBackSelected55.Enabled = False
            Exit Sub
        End If
        'Save the current selections
        _Selections = e.SelectedItems
        If e.SelectedItems.Count <> 0 Then
            Me.CmdRollBackSelected55.Enabled = True
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Looks for the file named by Logname55 in the Migration Logs folder under My Documents.
    ''' </summary>
    Private Sub cmdviewlog55_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdviewlog55.Click
        If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\\" & Logname55) = True Then
            Try
                ' Opens the file with its associated program, as in CmdViewLog_Click.
                Process.Start(My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\Migration Logs\" & Logname55)
            Catch ex As Exception
                MsgBox("Could not display the log file" & vbCrLf & ex.ToString, MsgBoxStyle.Information, "View log file")
            End Try
        Else
            MsgBox("Not logs to view!", MsgBoxStyle.Exclamation, "No logs")
        End If
    End Sub


    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim AboutDlg As New AboutBox1
        AboutDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Application.Exit closes every open form, which raises FormClosing for this one, and only
    ''' after a Yes answer.
    ''' </summary>
    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        'Display a yes no pop up
        If MsgBox("Are you sure you would like to close the application?", MsgBoxStyle.YesNo, "Close?") = MsgBoxResult.Yes Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Any edit to the creds55 values disables that result group, so items found with the old
    ''' credentials can't be acted on until a new search.
    ''' </summary>
    Private Sub creds55_UserDataChanged(ByVal Sender As Object) Handles creds55.UserDataChanged
        Me.GBMain_Items55.Enabled = False
    End Sub


    ''' <summary>
    ''' The same rule for the creds2000 values and their result group. _DomainInfo keeps the old
    ''' connection until the next search replaces it.
    ''' </summary>
    Private Sub creds2000_UserDataChanged(ByVal Sender As Object) Handles creds2000.UserDataChanged
        Me.GBMain_Items.Enabled = False
    End Sub

End Class
