' Lets the user pick source directory objects in a browser dialog and turns each picked row into a
' migration selection on the migration pack. DoSourceObjectBrowse2 first passes the already
' selected DNs to the browser as exclusions. After an OK with at least one pick, it maps the row
' attributes onto the source recipient and looks up mailbox database details, caching them per
' database. It then validates each selection, rebuilds the source list view while keeping the
' user's highlighted items, and updates buttons and labels. Errors for single rows are collected
' and shown together in a failure dialog at the end, and the browse button's click handler starts
' the whole process.
Imports System.ComponentModel
Imports System.Net.Mail
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORCommon.EnumAndConstant
Imports Ellerix.TORRADORCommon.MigWizard
Imports System.Security.Permissions
Imports System.IO
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinListView
Imports Ellerix.CommonClasses.LDAP
Imports Ellerix.CommonClasses.LDAP.Common
Imports Ellerix.CommonClasses.LDAP.Utilities
Imports Ellerix.TORRADORCommon
Imports Ellerix.Classes.ADObjectBrowser
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.AutoDiscoverHelper
Imports System.DirectoryServices.ActiveDirectory
Imports WindowsEnvironmentPickers


Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

#Region " Variables "
#End Region

#Region " Controls "
#End Region

#Region " Private Methods "

#Region " Source Objects "

    Private Sub DoSourceObjectBrowse2()
        ' Gathers one message per row that could not be added; it is passed to the validator and
        ' shown in the failure dialog after the list is refreshed.
        Dim failedSelections As New ArrayList
        Dim excludedDNs As New List(Of String)

        ' Every DN already in the pack is excluded from the browser, so the user cannot pick a
        ' recipient twice; the loop below still rechecks each DN.
        For Each sel As MigrationSelection In migrationPack.MigrationSelections
            excludedDNs.Add(sel.SourceRecipient.DN)
        Next
        sourceBrowser._PublicItems.ExcludedDNs = excludedDNs.ToArray

        ' Nothing happens unless the dialog returns OK and at least one row was picked; cancelling
        ' leaves the list and buttons untouched.
        If sourceBrowser.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK AndAlso sourceBrowser._PublicItems.SelectedCount <> 0 Then

            Try

                ' The controls that change or leave the selection list are disabled while rows are
                ' processed, and the Finally block turns them back on.
                Cursor = Cursors.WaitCursor
                Me.butLoadSourceObjectsFromSavedSelections.Enabled = False
                Me.butRemoveSelected.Enabled = False
                Me.butReportSourceObjects.Enabled = False
                Me.butImportSourceObjectsFromCVS.Enabled = False
                Me.butBrowseForSourceObjects.Enabled = False
                Me.cmdrecipselectnone.Enabled = False
                Me.CmdRecipSelectall.Enabled = False
                Me.butBack.Enabled = False
                Me.btnNext.Enabled = False
                Me.lblSourceSelections.Visible = True
                Refresh()
                ' Refresh and DoEvents let the disabled buttons and the label paint before the
                ' long loop blocks the UI thread.
                My.Application.DoEvents()

                Dim dtSelections As UltraDataSource = Nothing
                Dim startTS As DateTime = DateTime.Now
                ' When the legacy mode setting is off, the browser's default row set is used;
                ' otherwise only the attributes named below are requested.
                If HelperClass.ObtainAppSetting("UseLegacySourceBrowseMode", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                    dtSelections = sourceBrowser._PublicItems.SelectedRows
                Else
                    dtSelections = sourceBrowser._PublicItems.SelectedRows( _
                       {"distinguishedName", "cn", "givenname", "sn", "department", "physicaldeliveryofficename", "postaladdress", _
                       "l", "st", "postalcode", "co", "extension-data", "home-mdb", "othermailbox", _
                       "rdn", "mail", "public-delegates", "displayname", "manager", "useraccountcontrol", "proxyaddresses", _
                       "msexchhomeservername", "samaccountname", "adspath", "legacyexchangedn", "publicdelegates", _
                       "description", "wwwhomepage", "postofficebox", "homemdb", _
                       "url", "objectGUID"}) ' get the url at the end to get the mailbox size
                End If

                ' Exit Sub still runs the Finally block, which restores the buttons. The
                ' regrouping and the failure dialog are skipped.
                If dtSelections Is Nothing Then
                    MsgBox("Error during selection.", vbCritical, "Selection error")
                    Exit Sub
                End If

                ' The progress bar is only shown for more than 1000 rows; the loop checks its
                ' visibility before each step, so smaller picks never move it.
                If dtSelections.Rows.Count > 1000 Then
                    Me.lblSourceSelections.Show()
                    Me.pbarSourceSelections.Show()
                    Me.pbarSourceSelections.Value = 0
                    Me.pbarSourceSelections.Maximum = dtSelections.Rows.Count
                End If

                ' Maps a mailbox database DN to its system mailbox details, so each distinct
                ' database is read from the directory once per browse. For example, 500 users on
                ' two databases cause two lookups.
                Dim storeDetailCache As New Dictionary(Of String, SystemMailboxDetails)
                For Each row As UltraDataRow In dtSelections.Rows
                    If Me.pbarSourceSelections.Visible = True Then
                        Me.pbarSourceSelections.IncrementValue(1)
                    End If

                    ' Rows whose DN is already a source recipient in the pack are skipped without
                    ' a failure message.
                    If Not migrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(row.Item("distinguishedName")) Then
                        Try
                            Dim sel As New MigrationSelection
                            ' Attributes are only mapped when DirectoryIs55 is false; otherwise
                            ' the new selection goes to validation with its recipient unfilled.
                            If Not sourceBrowser._PublicItems.DirectoryIs55 Then
                                With sel.SourceRecipient
                                    .DisplayName = NZ(row.Item("displayname"), GetType(System.String))
                                    .FirstName = NZ(row.Item("givenname"), GetType(System.String))
                                    .LastName = NZ(row.Item("sn"), GetType(System.String))
                                    .Department = NZ(row.Item("department"), GetType(System.String))
                                    .Description = NZ(row.Item("description"), GetType(System.String))
                                    .WebPage = NZ(row.Item("wwwhomepage"), GetType(System.String))
                                    .Manager = NZ(row.Item("manager"), GetType(System.String))
                                    .Office = NZ(row.Item("physicaldeliveryofficename"), GetType(System.String))
                                    .Street = NZ(row.Item("postaladdress"), GetType(System.String))
                                    .POBox = NZ(row.Item("postofficebox"), GetType(System.String))
                                    .City = NZ(row.Item("l"), GetType(System.String))
                                    .Region = NZ(row.Item("st"), GetType(System.String))
                                    .ZipCode = NZ(row.Item("postalcode"), GetType(System.String))
                                    .Country = NZ(row.Item("co"), GetType(System.String))
                                    ' The account control flags are read as Int32, unlike the
                                    ' string attributes around them.
                                    .UserAccountControl = NZ(row.Item("useraccountcontrol"), GetType(System.Int32))
                                    .DN = NZ(row.Item("distinguishedname"), GetType(System.String))

                                    .HomeServer = NZ(row.Item("msexchhomeservername"), GetType(System.String))

                                    ' GUID collection can be turned off by setting. The GUID
                                    ' column is "ObjectGUID" by default and "objectGUID" in the
                                    ' legacy attribute set; the column lookup ignores case. The
                                    ' value must be a byte array, or the cast throws and the pick
                                    ' fails.
                                    If HelperClass.ObtainAppSetting("SkipSourceUserGuidCollection", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                                        .AdditionalProperties("GUID") = New System.Guid(CType(row.Item("ObjectGUID"), Byte())).ToString
                                    End If
                                    ' The proxy addresses may come back as an array or as a single
                                    ' string; each form becomes an ArrayList. Any other value
                                    ' leaves EmailAddresses as it was.
                                    Dim oProx As Object = NZ(row.Item("proxyaddresses"), GetType(System.Array))

                                    If TypeOf oProx Is [Array] Then
                                        .EmailAddresses = New ArrayList
                                        .EmailAddresses.AddRange(CType(oProx, Array))
                                    ElseIf TypeOf oProx Is String Then
                                        .EmailAddresses = New ArrayList
                                        .EmailAddresses.Add(oProx)
                                    End If
                                    .SamAccountName = NZ(row.Item("samaccountname"), GetType(System.String))
                                    ' Keeps only the part after the first backslash, so
                                    ' "DOMAIN\jdoe" becomes "jdoe".
                                    If .SamAccountName.Contains("\") Then
                                        .SamAccountName = .SamAccountName.Split("\"c)(1)
                                    End If
                                    .PrimarySmtp(False) = NZ(row.Item("mail"), GetType(System.String))
                                    .SourcePath = NZ(row.Item("adspath"), GetType(System.String))

                                    .SourceMailStoreDN = NZ(row.Item("homemdb"), GetType(System.String))

                                    Dim mbxDetail As SystemMailboxDetails = Nothing
                                    ' On a cache miss, a directory entry for the store DN is
                                    ' cloned from the browser's root entry and disposed when the
                                    ' lookup ends. The details are only cached once the lookup has
                                    ' succeeded.
                                    If Not storeDetailCache.ContainsKey(.SourceMailStoreDN) Then
                                        Using mbxDbDE As System.DirectoryServices.DirectoryEntry = Ellerix.CommonClasses.LDAP.Common.CloneDirEntry(sourceBrowser._PublicItems.RootEntry, .SourceMailStoreDN, "")
                                            ' The second argument is true only when the source
                                            ' Exchange version equals 16.
                                            mbxDetail = Ellerix.CommonClasses.LDAP.Utilities.SystemMailboxDetailsFromDatabase(mbxDbDE, migrationPack.MigrationType.SourceExchangeVersion = 16)
                                            If mbxDetail.HadError Then
                                                ' Rethrowing the stored error makes the catch below
                                                ' record this row as failed. Nothing is cached, so
                                                ' the next row on the same database tries the lookup
                                                ' again.
                                                Throw mbxDetail.Lasterror
                                            End If
                                        End Using
                                        storeDetailCache.Add(.SourceMailStoreDN, mbxDetail)
                                    Else
                                        mbxDetail = storeDetailCache(.SourceMailStoreDN)
                                    End If

                                    ' The server value goes through GetFQDNFromNetworkAddress
                                    ' before it is stored. The other system mailbox details are
                                    ' copied as they are.
                                    .AdditionalProperties("SourceSysMbxServer") = GetFQDNFromNetworkAddress(mbxDetail.SystemMailboxServer)
                                    .AdditionalProperties("SourceSysMbxDN") = mbxDetail.SystemMailboxLegDn
                                    .AdditionalProperties("SourceSysMbxServerDN") = mbxDetail.SystemMailboxServerLegDN
                                    .AdditionalProperties("SourceSysMbxServerSite") = mbxDetail.SystemMailboxServerSite
                                    .AdditionalProperties("SourceSysMbxServerDistinguishedName") = mbxDetail.SystemMailboxServerDistinguishedName
                                    .AdditionalProperties("SourceSysMbxDatabaseDistinguishedName") = mbxDetail.SystemMailboxDatabaseDistinguishedName
                                    ' Takes the store DN up to the first ",cn=", found without
                                    ' regard to case: "CN=DB01,CN=Databases,..." gives "CN=DB01".
                                    ' If there is no such marker, IndexOf returns -1, Substring
                                    ' throws, and the row ends up in failedSelections.
                                    .SourceMailStore = .SourceMailStoreDN.Substring(0, .SourceMailStoreDN.ToLower.IndexOf(",cn="))


                                    ' HasDelegates depends only on whether NZ returned a
                                    ' non-Nothing value. The type checks below decide whether
                                    ' Delegates is filled.
                                    Dim _delegates As Object = NZ(row.Item("publicdelegates"), GetType(System.String))
                                    .HasDelegates = _delegates IsNot Nothing
                                    If TypeOf _delegates Is [Array] Then
                                        .Delegates = New ArrayList
                                        .Delegates.AddRange(CType(_delegates, Array))
                                    ElseIf TypeOf _delegates Is String Then
                                        .Delegates = New ArrayList
                                        .Delegates.Add(_delegates)
                                    End If

                                    .LegacyExchangeDN = NZ(row.Item("legacyexchangedn"), GetType(System.String))
                                    ' The url attribute is scanned for a "MailboxSize:" line. The
                                    ' 12-character prefix is cut off, so "MailboxSize:2048" gives
                                    ' 2048. A value that does not parse as a number throws and
                                    ' fails the row.
                                    Dim _mailboxSize As Object = NZ(row.Item("url"), GetType(System.Array))
                                    If TypeOf _mailboxSize Is Array Then
                                        For Each line As String In _mailboxSize
                                            If line.StartsWith("MailboxSize:", StringComparison.OrdinalIgnoreCase) Then
                                                .MailboxSize = Long.Parse(line.Substring(12))
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End With
                            End If
                            If sel IsNot Nothing Then
                                ' The selection is added only when ValidateSourceSelections
                                ' returns False. That call also receives failedSelections.
                                If Not MigWizard.ValidateSourceSelections(sel, failedSelections) Then
                                    migrationPack.MigrationSelections.Add(sel)
                                End If
                            Else
                                failedSelections.Add("The following user, " & sel.SourceRecipient.DN & ", failed to be selected for migration. [34556]")
                            End If
                        Catch ex As Exception
                            ' Any exception while building one row is recorded with its DN and
                            ' full exception text, and the loop goes on with the next row.
                            failedSelections.Add("The following user, " & row.Item("distinguishedname") & ", failed to be selected for migration; " & ex.ToString)
                        End Try
                    End If
                Next

                Try
                    ' Painting is suspended while the list is cleared and refilled; EndUpdate in
                    ' the Finally block resumes it even if this block throws.
                    lstvSourceSelectionsLV.BeginUpdate() 'hold on repaints
                    ' The values of sub item 1 of the highlighted items are saved, so the same
                    ' entries can be highlighted again after the list is rebuilt from the pack.
                    Dim _listSelected As New List(Of String)
                    For Each lvi As UltraListViewItem In lstvSourceSelectionsLV.SelectedItems
                        _listSelected.Add(lvi.SubItems.Item(1).Value)
                    Next
                    lstvSourceSelectionsLV.Items.Clear()

                    ' The list is rebuilt from every selection in the pack, not just the rows
                    ' added in this browse.
                    Dim lvItems As UltraListViewItem() = migrationPack.MigrationSelections.GetListViewItems_SourceSelections()
                    lstvSourceSelectionsLV.Items.AddRange(lvItems)

                    For Each lvi As UltraListViewItem In lstvSourceSelectionsLV.Items
                        For Each sel As String In _listSelected
                            ' Matching ignores case, and each saved value can highlight more than
                            ' one rebuilt item.
                            If CStr(lvi.SubItems.Item(1).Value).Equals(sel, StringComparison.OrdinalIgnoreCase) Then
                                lstvSourceSelectionsLV.SelectedItems.Add(lvi)
                            End If
                        Next
                    Next

                    UpdateSelectedMBLabel(lvItems)

                    ' A non-zero count counts as True, so Next and Report are enabled only when
                    ' the list has items.
                    If lstvSourceSelectionsLV.Items.Count Then
                        Me.btnNext.Enabled = True
                        Me.butReportSourceObjects.Enabled = True
                    Else
                        Me.btnNext.Enabled = False
                        Me.butReportSourceObjects.Enabled = False
                    End If

                    ' Creating AD accounts requires at least one highlighted item.
                    If lstvSourceSelectionsLV.SelectedItems.Count Then
                        Me.butCreateADAccountForSelected.Enabled = True
                    Else
                        Me.butCreateADAccountForSelected.Enabled = False
                    End If
                    Me.lblRecipisSelectedforMig.Text = String.Format(RecipientSelectedForMigration, lstvSourceSelectionsLV.Items.Count)
                Catch ex As Exception

                    Try
                        ' Errors while refreshing the list are appended to UnhandledExceptions.txt
                        ' in the application folder with a timestamp, process name and method. A
                        ' namespace prefix in the stack trace is replaced by "Application". Errors
                        ' while writing the file are ignored.
                        System.IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\UnhandledExceptions.txt", _
                                                         Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - " & _
                                                         "Current Method: " & "FormMigration.DoSourceObjectBrowse2" & vbCrLf & _
                                                         vbTab & ex.Message & vbCrLf & _
                                                         Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                    Catch
                    End Try
                End Try
            Finally
                ' This block runs on every exit path. It ends the list update, hides the progress
                ' controls, re-enables the buttons (Next and Report only when the list has items)
                ' and resets the cursor.
                lstvSourceSelectionsLV.EndUpdate() 'resume repaints
                Me.lblSourceSelections.Hide()
                Me.pbarSourceSelections.Hide()
                Me.butLoadSourceObjectsFromSavedSelections.Enabled = True
                Me.butReportSourceObjects.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                Me.butImportSourceObjectsFromCVS.Enabled = True
                Me.butBrowseForSourceObjects.Enabled = True
                Me.cmdrecipselectnone.Enabled = True
                Me.CmdRecipSelectall.Enabled = True
                Me.butBack.Enabled = True
                Me.btnNext.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                Me.Cursor = Cursors.Default
            End Try

            ' Runs only after a completed browse; the Exit Sub path above skips it.
            GroupSourceRecipientScreen()

            ' The failure dialog is modal and is disposed once it closes.
            If failedSelections IsNot Nothing AndAlso failedSelections.Count Then
                Dim frmFV As New FrmFailedValidation With {.FailedSelections = failedSelections}
                frmFV.ShowDialog()
                frmFV.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Used to launch the browse for ad or exchange objects process.
    ''' </summary>
    ''' <remarks>
    ''' As of now this routine is only calling DoBrowseForADRecipients routine to handle
    ''' the ad object browse process.
    ''' </remarks>
    Private Sub DoSourceObjectBrowse()
        ' The AD browse runs for every source version except UnknownLegacy; for that version this
        ' routine does nothing.
        If migrationPack.MigrationType.SourceExchangeVersion <> MigrationType.ExchangeVersion.UnknownLegacy Then
            DoBrowseForADRecipients()
        End If
    End Sub

    ''' <summary>
    ''' Event handler for button clicks for each of the
    ''' button objects on the screen.
    ''' </summary>
    ''' <param name="sender">Represent the sender object (usually button)</param>
    ''' <param name="e">Represent the passed event arguments</param>
    ''' <remarks>
    ''' Although it accepts control click from the buttons, it only
    ''' handles event for the source object browse button.
    ''' </remarks>
    Private Sub CmdBrowseForSourceObjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butBrowseForSourceObjects.Click
        ' Only the source browse button is wired here, and only that sender starts
        ' DoSourceObjectBrowse2.
        If sender Is butBrowseForSourceObjects Then : DoSourceObjectBrowse2()
        End If
    End Sub

#End Region

#End Region

End Class
