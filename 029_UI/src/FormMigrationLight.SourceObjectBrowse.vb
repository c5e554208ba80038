' Lets the user pick source mailboxes for a migration, adds each new one to
' migrationPack.MigrationSelections, and then rebuilds the source selection list view from the
' whole collection. There are two paths. An Office 365 source uses an Office 365 browse dialog and
' maps each chosen user and mailbox pair into a MigrationSelection. Any other source uses the
' shared directory browser, with DNs already selected excluded, and maps each returned attribute
' row. Rows flagged DirectoryIs55 use one mapping; other rows use a second mapping that also looks
' up system mailbox details once per mailbox database. Per-user failures are gathered as messages
' and shown in a dialog at the end, and the Finally blocks re-enable the screen's buttons.
#Region "Imports"

Imports System.Data.SqlClient
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic.CallType
Imports Infragistics.Win.UltraWinToolbars
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win.UltraWinGrid.CellEvents
Imports Infragistics.Win.Layout
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win.UltraWinListView
Imports Infragistics.Win.UltraWinDataSource
Imports Microsoft.Win32
Imports ElleRix.Application.UI
Imports ElleRix.Application.UI.WindowsEnvironmentPickers
Imports ElleRix.TORRADORCommon
Imports ElleRix.TORRADORCommon.DomainObjects
Imports ElleRix.TORRADORCommon.HelperClass
Imports ElleRix.TORRADORCommon.MoveMailbox
Imports ElleRix.TORRADORCommon.ProfileManagement
Imports ElleRix.TORRADORCommon.PSScriptConfig
Imports ElleRix.TORRADORCommon.EnumAndConstant
Imports ElleRix.TORRADORCommon.UITaskManagement
Imports System.Web
Imports ElleRix.TORRADORCommon.DomainObjects.MailboxSizes
Imports ElleRix.CommonClasses.LDAP
Imports ElleRix.TORRADORCommon.EllerixADHelperClass
Imports ElleRix.CommonClasses.ExtensionsAndUtils
Imports ElleRix.CommonClasses.MAPI.Office365
Imports Ellerix.TORRADOR.UI
Imports Ellerix.CommonClasses.MAPI.CalendarLegacy
Imports Newtonsoft.Json

#End Region

Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

#Region "recipient selection events"

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its results are the entries added to
    ''' migrationPack.MigrationSelections and the refreshed lstvSourceSelectionsLV, together with
    ''' its labels and button states.
    ''' </summary>
    Private Sub DoSourceObjectBrowse2()
        ' Holds one message string per user that could not be added, in both branches. When it
        ' stays empty, no failure dialog is shown.
        Dim failedSelections As New ArrayList
        ' The Office 365 branch ends with its own Return, so the Else branch runs only for
        ' non-Office 365 sources.
        If migrationPack.IsOffice365BasedSource Then

            ' The Using block disposes the dialog even if mapping throws. The helper and mode must
            ' be set before ShowDialog.
            Using myofficeBrowser As New FrmBrowseForMatch_o365
                myofficeBrowser.Office365Helper = _Office365Helper_Source
                myofficeBrowser.OperatingMode = FrmBrowseForMatch_o365.Mode.BrowseForSourceO365Users
                ' Only OK adds users. On Cancel, control still reaches the list rebuild and the
                ' control re-enabling below, because that Try sits outside this If.
                If myofficeBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then


                    ' Entries whose value is Nothing are skipped by the check below.
                    For Each kvp As KeyValuePair(Of String, SelectedItem) In myofficeBrowser.SelectedItems

                        ' Duplicates are detected by the mailbox's LegacyExchangeDN. Users added
                        ' earlier in this same loop count too, because each selection is added as
                        ' soon as it is built.
                        If kvp.Value IsNot Nothing AndAlso Not MigrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(kvp.Value.Mailbox.LegacyExchangeDN) Then

                            ' Read before the Try so the Catch can name the user in its message.
                            Dim email As String = kvp.Value.MsolUser.UserPrincipalName

                            Try

                                Dim mySelection As New MigrationSelection
                                With mySelection.SourceRecipient
                                    ' The same MsolUser object is also kept in SourceMSOLUser
                                    ' below, so code can reach it either way.
                                    .AdditionalProperties("MsolUserData") = kvp.Value.MsolUser
                                    .DisplayName = kvp.Value.MsolUser.DisplayName
                                    .FirstName = kvp.Value.MsolUser.GivenName
                                    .LastName = kvp.Value.MsolUser.Surname
                                    .Department = kvp.Value.MsolUser.Department
                                    .Office = kvp.Value.MsolUser.OfficeLocation
                                    .Street = kvp.Value.MsolUser.StreetAddress
                                    .City = kvp.Value.MsolUser.City
                                    .ZipCode = kvp.Value.MsolUser.PostalCode
                                    .Country = kvp.Value.MsolUser.Country
                                    .LegacyExchangeDN = kvp.Value.Mailbox.LegacyExchangeDN
                                    .HomeServer = kvp.Value.Mailbox.ServerName
                                    ' New Guid(String) parses the user ID. An ID that is not in a
                                    ' GUID format throws, and the user lands in failedSelections.
                                    .AdditionalProperties.Item("GUID") = New Guid(kvp.Value.MsolUser.ID)
                                    ' Addresses are appended to the recipient's existing
                                    ' EmailAddresses collection rather than replacing it.
                                    .EmailAddresses.AddRange(kvp.Value.Mailbox.EmailAddresses.ToArray)
                                    ' DN is set to the LegacyExchangeDN, the same value the
                                    ' duplicate check at the loop start is given.
                                    .DN = kvp.Value.Mailbox.LegacyExchangeDN

                                    ' A UPN of the form name@domain yields "name". A UPN without
                                    ' "@" leaves SamAccountName unset.
                                    If kvp.Value.MsolUser.UserPrincipalName.Contains("@") Then .SamAccountName = kvp.Value.MsolUser.UserPrincipalName.Split("@")(0)
                                    .PrimarySmtp(False) = kvp.Value.Mailbox.PrimarySmtpAddress
                                    .SourceMailStore = kvp.Value.Mailbox.Database
                                    .SourceMailStoreDN = kvp.Value.Mailbox.ServerLegacyDN
                                    ' Marks the recipient as coming from Office 365. The two lines
                                    ' after it keep the raw user and mailbox objects on the
                                    ' recipient.
                                    .IsSourceOffice365based = True
                                    .SourceMSOLUser = kvp.Value.MsolUser
                                    .SourceMailboxUser = kvp.Value.Mailbox


                                End With


                                ' In this branch selections are added directly, without the
                                ' MigWizard.ValidateSourceSelections step used for directory rows.
                                If mySelection IsNot Nothing Then MigrationPack.MigrationSelections.Add(mySelection)

                            Catch ex As Exception
                                ' ex.ToString puts the exception type, message and stack trace
                                ' into the message shown to the user.
                                failedSelections.Add("The following user, " & email & ", failed to be selected for migration; " & ex.ToString)

                            End Try
                        End If

                    Next

                End If
            End Using
            Try

                ' Paired with EndUpdate in the Finally, so the list repaints once even if the
                ' rebuild throws.
                lstvSourceSelectionsLV.BeginUpdate()

                ' Remembers the current selection by the text of sub item 1, because Items.Clear
                ' discards the item objects themselves.
                Dim seletedItems As New List(Of String)
                For Each item As UltraListViewItem In lstvSourceSelectionsLV.SelectedItems
                    seletedItems.Add(item.SubItems(1).Value)
                Next

                lstvSourceSelectionsLV.Items.Clear()
                ' The list is rebuilt from every selection in the pack, not only the ones just
                ' added.
                Dim lvItems As UltraListViewItem() = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
                lstvSourceSelectionsLV.Items.AddRange(lvItems)

                Dim lvSeletedItems As New List(Of UltraListViewItem)
                ' Reselects every rebuilt item whose sub item 1 equals a remembered value,
                ' ignoring case. The cost is items times remembered values; for example, 2,000
                ' items and 50 selections give 100,000 comparisons.
                For Each item As UltraListViewItem In lstvSourceSelectionsLV.Items
                    For Each SelectItem As String In seletedItems
                        If CStr(item.SubItems(1).Value).Equals(SelectItem, StringComparison.OrdinalIgnoreCase) Then
                            lstvSourceSelectionsLV.SelectedItems.Add(item)
                        End If
                    Next

                Next


                ' Receives the full item array, so the label reflects all selections.
                UpdateSelectedMBLabel(lvItems)

                Dim selectedCount As Integer = lstvSourceSelectionsLV.Items.Count
                ' The count is the number of list items, which equals the number of selections
                ' shown.
                lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selectedCount)

            Catch ex As Exception
                Try
                    ' Refresh errors are appended to UnhandledExceptions.txt next to the
                    ' executable, with "Ellerix" replaced case-insensitively in the stack
                    ' trace. The inner Catch keeps a logging failure from escaping.
                    File.AppendAllText(My.Application.Info.DirectoryPath & "\" & "UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & "Current Method: " &
                                       "FormMigrationLight.DoSourceObjectBrowse2" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                Catch

                End Try
            Finally
                ' Finally enables Next and the report button only when the list has items, and
                ' it also runs when the browse added nothing.
                lstvSourceSelectionsLV.EndUpdate()
                ' Hidden unconditionally; in this branch they are never shown, so this only resets
                ' state.
                lblSourceSelections.Hide()
                pbarSourceSelections.Hide()
                '###############################################################

                butLoadSourceObjectsFromSavedSelections.Enabled = True
                butReportSourceObjects.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                butImportSourceObjectsFromCVS.Enabled = True
                butBrowseForSourceObjects.Enabled = True
                cmdrecipselectnone.Enabled = True
                CmdRecipSelectall.Enabled = True
                butBack.Enabled = True
                btnNext.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                Cursor = Cursors.Default
                '###############################################################
            End Try

            ' Runs after the Finally whether or not the dialog returned OK.
            GroupSourceRecipientScreen()

            ' Count is used as a Boolean, so any nonzero count shows the dialog; for example, 0
            ' failures shows nothing.
            If failedSelections IsNot Nothing AndAlso failedSelections.Count Then


                ' Shown modally and disposed as soon as the user closes it.
                Dim failedSelectionDialog As New FrmFailedValidation
                failedSelectionDialog.FailedSelections = failedSelections
                failedSelectionDialog.ShowDialog()
                failedSelectionDialog.Dispose()
            End If

            ' Ends the Office 365 path so that the directory-browse code below does not run.
            Return
        Else
            'Invoke new DSbrowse coming from DS project.
            Dim excludeList As New List(Of String)

            ' The cast requires MigrationSelections to be an ArrayList or a type derived from it.
            ' The DN of each existing selection is collected so the browser can hide recipients
            ' already chosen.
            For Each mySelection As MigrationSelection In CType(migrationPack.MigrationSelections, ArrayList)
                excludeList.Add(mySelection.SourceRecipient.DN)
            Next

            ' Replaced on every call, so removals made since the last browse are no longer
            ' excluded.
            sourceBrowser._PublicItems.ExcludedDNs = excludeList.ToArray


            ' Needs both OK and at least one selected row. Otherwise execution skips to
            ' GroupSourceRecipientScreen, with no list rebuild and no change to the buttons.
            If sourceBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK AndAlso sourceBrowser._PublicItems.SelectedCount <> 0 Then
                Try


                    ' Locks the screen while rows are processed. Refresh and DoEvents paint the
                    ' disabled state before the long loop starts.
                    Cursor = Cursors.WaitCursor
                    butLoadSourceObjectsFromSavedSelections.Enabled = False
                    butRemoveSelected.Enabled = False
                    butReportSourceObjects.Enabled = False
                    butImportSourceObjectsFromCVS.Enabled = False
                    butBrowseForSourceObjects.Enabled = False
                    cmdrecipselectnone.Enabled = False
                    CmdRecipSelectall.Enabled = False
                    butBack.Enabled = False
                    btnNext.Enabled = False
                    lblSourceSelections.Visible = True
                    Me.Refresh()
                    My.Application.DoEvents()

                    Dim mySelectedObjects As UltraDataSource = Nothing

                    Dim mylastTime As DateTime = DateTime.Now

                    ' With the setting off (default False), the browser returns its default
                    ' columns. With it on, the explicit attribute list below is requested.
                    If ObtainAppSetting("UseLegacySourceBrowseMode", AppSettingType.Control, "Control", False, "") = False Then
                        mySelectedObjects = sourceBrowser._PublicItems.SelectedRows
                    Else
                        ' The list covers the columns both mappings read, for example "home-mdb"
                        ' and "rdn" for DirectoryIs55 rows, and "homemdb" and
                        ' "msexchhomeservername" for the others.
                        mySelectedObjects = sourceBrowser._PublicItems.SelectedRows(New String() {"distinguishedName", "cn", "givenname", "sn", "department", "physicaldeliveryofficename", "postaladdress", "l", "st", "postalcode", "co", "extension-data", "home-mdb", "othermailbox", "rdn", "mail", "public-delegates", "displayname", "manager", "useraccountcontrol", "proxyaddresses", "msexchhomeservername", "samaccountname", "adspath", "legacyexchangedn", "publicdelegates", "description", "wwwhomepage", "postofficebox", "homemdb", "url", "objectGUID"})
                    End If


                    ' On Nothing the Finally still restores the buttons.
                    ' GroupSourceRecipientScreen and the failure dialog are skipped.
                    If mySelectedObjects Is Nothing Then MsgBox("Error during selection.", MsgBoxStyle.Critical, "Selection error") : Return

                    ' The progress bar appears only above 1000 rows. For 1500 rows, Maximum
                    ' becomes 1500, and each row steps it by one.
                    If mySelectedObjects.Rows.Count > 1000 Then
                        lblSourceSelections.Show()
                        pbarSourceSelections.Show()
                        pbarSourceSelections.Value = 0
                        pbarSourceSelections.Maximum = mySelectedObjects.Rows.Count
                    End If

                    ' Caches system mailbox details by mailbox database DN, so the directory is
                    ' queried once per database. For example, 500 users spread over 3 databases
                    ' cause 3 lookups.
                    Dim sysmbxDictionary As New Dictionary(Of String, SystemMailboxDetails)


                    For Each row As UltraDataRow In mySelectedObjects.Rows
                        ' Incremented for every row, duplicates included, so the bar reaches
                        ' Maximum.
                        If pbarSourceSelections.Visible Then pbarSourceSelections.IncrementValue(1)

                        ' Rows whose distinguishedName already belongs to a selection are skipped
                        ' silently.
                        If Not migrationPack.MigrationSelections.ContainsSourceRecipientBySourceDN(CStr(row("distinguishedName"))) Then
                            Try


                                Dim mySelection As New MigrationSelection
                                ' Chooses between the two attribute mappings for the whole batch,
                                ' based on the browser's directory flag.
                                If sourceBrowser._PublicItems.DirectoryIs55 Then
                                    With mySelection.SourceRecipient
                                        Dim tmpStr As String = EllerixADHelperClass.DNtoX500(CStr(NZ(row("home-mdb"), GetType(String))))

                                        ' Drops the last "/"-separated segment of the converted
                                        ' home-mdb value; for example, "/a/b/c" becomes "/a/b". A
                                        ' value with no "/" makes Substring throw, and the row
                                        ' fails.
                                        tmpStr = tmpStr.Substring(0, tmpStr.LastIndexOf("/"))

                                        .AdditionalProperties.Item("SourceSysMbxServer") = sourceBrowser._PublicItems.DirectoryServer
                                        .AdditionalProperties.Item("SourceSysMbxDN") = tmpStr & "/cn=Microsoft System Attendant"
                                        .AdditionalProperties.Item("SourceSysMbxServerDN") = tmpStr
                                        ' In this mapping the GUID is the organization's GUID from
                                        ' the source environment, not a per-user value.
                                        .AdditionalProperties.Item("GUID") = migrationPack.SourceEnvironment.ExchangeOrgInfo.OrgGUID

                                        .SourcePath = NZ(row("adspath"), GetType(String))
                                        .Is55Recipient = True


                                        .DisplayName = NZ(row("cn"), GetType(String))
                                        .FirstName = NZ(row("givenname"), GetType(String))
                                        .LastName = NZ(row("sn"), GetType(String))
                                        .Department = NZ(row("department"), GetType(String))
                                        ' Manager, POBox and UserAccountControl are not read from
                                        ' the directory here and are set to empty or zero values.
                                        .Manager = Nothing
                                        .Office = NZ(row("physicaldeliveryofficename"), GetType(String))
                                        .Street = NZ(row("postaladdress"), GetType(String))
                                        .POBox = String.Empty
                                        .City = NZ(row("l"), GetType(String))
                                        .Region = NZ(row("st"), GetType(String))
                                        .ZipCode = NZ(row("postalcode"), GetType(String))
                                        .Country = NZ(row("co"), GetType(String))
                                        .UserAccountControl = 0
                                        .DN = NZ(row("distinguishedName"), GetType(String))
                                        ' Each extension-data value is handled as a byte array. A
                                        ' value of any other element type throws inside the Try
                                        ' and is ignored.
                                        Dim tmpobj = NZ(row("extension-data"), GetType(Array))
                                        Try
                                            If TypeOf tmpobj Is Array Then
                                                For Each o As Byte() In tmpobj
                                                    ' Bytes are turned into characters with the system
                                                    ' default encoding, and the resulting text is
                                                    ' searched for a fixed hex prefix.
                                                    Dim extensionValueHex As New StringBuilder(System.Text.Encoding.Default.GetString(o))
                                                    If extensionValueHex.ToString.StartsWith("4D61696C626F7853697A65") Then
                                                        ' Reads eight two-character pairs from positions 38
                                                        ' down to 24, reversing their order, and parses the
                                                        ' result as hex. For example, "0100000000000000" at
                                                        ' positions 24 to 39 becomes "0000000000000001",
                                                        ' which is 1.
                                                        .MailboxSize = Long.Parse(extensionValueHex.ToString(38, 2) & extensionValueHex.ToString(36, 2) & extensionValueHex.ToString(34, 2) & extensionValueHex.ToString(32, 2) & extensionValueHex.ToString(30, 2) & extensionValueHex.ToString(28, 2) & extensionValueHex.ToString(26, 2) & extensionValueHex.ToString(24, 2), NumberStyles.HexNumber)
                                                        ' Only the first value with the prefix is used. Any
                                                        ' parse error is swallowed by the empty Catch,
                                                        ' leaving MailboxSize unchanged.
                                                        Exit For
                                                    End If
                                                Next

                                            End If
                                        Catch
                                        End Try

                                        ' HomeServer is rebuilt from the converted home-mdb value:
                                        ' the last segment and any empty segments are dropped. For
                                        ' example, "/o=A//cn=B/cn=C" splits into five parts, the
                                        ' loop stops before "cn=C", and the result is "/o=A/cn=B".
                                        .HomeServer = NZ(row("home-mdb"), GetType(String))
                                        If .HomeServer <> "" Then
                                            Dim tmparray() As String = EllerixADHelperClass.DNtoX500(.HomeServer).Split("/")
                                            .HomeServer = ""
                                            For J As Integer = 0 To tmparray.Length - 2
                                                If tmparray(J) <> "" Then
                                                    .HomeServer += "/" & tmparray(J)
                                                End If
                                            Next
                                        Else
                                            ' An empty home-mdb fails the whole row through the
                                            ' outer Catch.
                                            Throw New Exception("Could not get the home-MDB property of the source recipient")
                                        End If

                                        ' Errors while reading "othermailbox" are ignored, so the
                                        ' recipient keeps whatever EmailAddresses it already had.
                                        Try
                                            Dim tmpMailObj = NZ(row("othermailbox"), GetType(Array))
                                            If TypeOf tmpMailObj Is Array Then
                                                .EmailAddresses = New ArrayList
                                                .EmailAddresses.AddRange(tmpMailObj)
                                            ElseIf TypeOf tmpMailObj Is String Then
                                                .EmailAddresses = New ArrayList
                                                .EmailAddresses.Add(tmpMailObj)

                                            End If
                                        Catch ex As Exception

                                        End Try

                                        ' In this mapping the rdn attribute supplies the account
                                        ' name.
                                        .SamAccountName = NZ(row("rdn"), GetType(String))
                                        .PrimarySmtp(False) = NZ(row("mail"), GetType(String))
                                        .SourceMailStoreDN = NZ(row("home-mdb"), GetType(String))
                                        ' HasDelegates is True whenever NZ returns any object.
                                        ' Delegates are filled only for an array or string value.
                                        Dim tmpobj2 = NZ(row("public-delegates"), GetType(Array))
                                        .HasDelegates = (Not tmpobj2 Is Nothing)
                                        If TypeOf tmpobj2 Is Array Then
                                            .Delegates = New ArrayList
                                            .Delegates.AddRange(tmpobj2)
                                        ElseIf TypeOf tmpobj2 Is String Then
                                            .Delegates = New ArrayList
                                            .Delegates.Add(tmpobj2)

                                        End If

                                        Try
                                            ' If the DN cannot be converted, LegacyExchangeDN is
                                            ' set to an empty string rather than failing the row.
                                            .LegacyExchangeDN = DNtoX500(.DN)
                                        Catch ex As Exception
                                            .LegacyExchangeDN = String.Empty
                                        End Try
                                    End With
                                Else

                                    With mySelection.SourceRecipient


                                        .DisplayName = NZ(row("displayname"), GetType(String))
                                        .FirstName = NZ(row("givenname"), GetType(String))
                                        .LastName = NZ(row("sn"), GetType(String))
                                        .Department = NZ(row("department"), GetType(String))
                                        .Description = NZ(row("description"), GetType(String))
                                        .WebPage = NZ(row("wwwhomepage"), GetType(String))
                                        .Manager = NZ(row("manager"), GetType(String))
                                        .Office = NZ(row("physicaldeliveryofficename"), GetType(String))
                                        .Street = NZ(row("postaladdress"), GetType(String))
                                        .POBox = NZ(row("postofficebox"), GetType(String))
                                        .City = NZ(row("l"), GetType(String))
                                        .Region = NZ(row("st"), GetType(String))
                                        .ZipCode = NZ(row("postalcode"), GetType(String))
                                        .Country = NZ(row("co"), GetType(String))
                                        ' CInt throws for a value that cannot convert to an
                                        ' Integer, which fails the row.
                                        .UserAccountControl = CInt(NZ(row("useraccountcontrol"), GetType(Integer)))
                                        .DN = NZ(row("distinguishedname"), GetType(String))
                                        .HomeServer = NZ(row("msexchhomeservername"), GetType(String))
                                        If ObtainAppSetting("SkipSourceUserGuidCollection", AppSettingType.Control, "Control", False, "") = False Then
                                            ' The GUID is read from the "objectGUID" column. Both
                                            ' attribute sets request it (the default one as
                                            ' "ObjectGUID"), and the row lookup ignores case. A value
                                            ' that is not a 16-byte array makes the Guid
                                            ' constructor throw, and the row fails. When
                                            ' SkipSourceUserGuidCollection is set, no GUID
                                            ' property is written at all.
                                            Dim tmpguid As New Guid(CType(row("objectGUID"), Byte()))
                                            ' Stored as the GUID's string form here, whereas the
                                            ' Office 365 branch stores a Guid object.
                                            .AdditionalProperties.Item("GUID") = CType(tmpguid.ToString, Object)
                                        End If

                                        ' A multi-valued result is copied whole. A single string
                                        ' becomes a one-element list. Anything else leaves
                                        ' EmailAddresses as it was.
                                        Dim tmpobj = NZ(row("proxyaddresses"), GetType(Array))
                                        If TypeOf tmpobj Is Array Then
                                            .EmailAddresses = New ArrayList
                                            .EmailAddresses.AddRange(tmpobj)
                                        ElseIf TypeOf tmpobj Is String Then
                                            .EmailAddresses = New ArrayList
                                            .EmailAddresses.Add(tmpobj)

                                        End If

                                        .SamAccountName = NZ(row("samaccountname"), GetType(String))
                                        If .SamAccountName.Contains("\") Then .SamAccountName = .SamAccountName.Split("\")(1)
                                        .PrimarySmtp(False) = NZ(row("mail"), GetType(String))
                                        .SourcePath = NZ(row("adspath"), GetType(String))
                                        .SourceMailStoreDN = NZ(row("homemdb"), GetType(String))


                                        Dim tmpSysMBDetail As SystemMailboxDetails = Nothing

                                        ' On a cache miss the database's directory entry is
                                        ' opened, the details are read, and the entry is disposed.
                                        If Not sysmbxDictionary.ContainsKey(.SourceMailStoreDN) Then
                                            Using mydbEntry As DirectoryEntry = CloneDirEntry(sourceBrowser._PublicItems.RootEntry, .SourceMailStoreDN, "")

                                                ' The second argument is True only when the source
                                                ' Exchange version is Exchange 2010.
                                                tmpSysMBDetail = SystemMailboxDetailsFromDatabase(mydbEntry, (migrationPack.MigrationType.SourceExchangeVersion = MigrationType.ExchangeVersion.Exchange2010))
                                                If tmpSysMBDetail.HadError Then

                                                    ' Rethrowing before the Add means a failed lookup is
                                                    ' not cached. The next row on the same database
                                                    ' tries again and may fail the same way.
                                                    Throw tmpSysMBDetail.Lasterror

                                                End If
                                            End Using
                                            sysmbxDictionary.Add(.SourceMailStoreDN, tmpSysMBDetail)
                                        Else
                                            tmpSysMBDetail = sysmbxDictionary(.SourceMailStoreDN)
                                        End If

                                        ' These six properties are copied from the cached details,
                                        ' so every recipient on one database gets identical
                                        ' values.
                                        .AdditionalProperties.Item("SourceSysMbxServer") = CType(GetFQDNFromNetworkAddress(tmpSysMBDetail.SystemMailboxServer), Object)
                                        .AdditionalProperties.Item("SourceSysMbxDN") = CType(tmpSysMBDetail.SystemMailboxLegDn, Object)
                                        .AdditionalProperties.Item("SourceSysMbxServerDN") = CType(tmpSysMBDetail.SystemMailboxServerLegDN, Object)
                                        .AdditionalProperties.Item("SourceSysMbxServerSite") = CType(tmpSysMBDetail.SystemMailboxServerSite, Object)
                                        .AdditionalProperties.Item("SourceSysMbxServerDistinguishedName") = CType(tmpSysMBDetail.SystemMailboxServerDistinguishedName, Object)
                                        .AdditionalProperties.Item("SourceSysMbxDatabaseDistinguishedName") = CType(tmpSysMBDetail.SystemMailboxDatabaseDistinguishedName, Object)


                                        ' Keeps the text before the first ",cn=", ignoring case;
                                        ' for example, "CN=DB1,CN=Databases,..." gives "CN=DB1". A
                                        ' DN without ",cn=" makes IndexOf return -1, Substring
                                        ' throws, and the row fails.
                                        .SourceMailStore = .SourceMailStoreDN.Substring(0, .SourceMailStoreDN.ToLower.IndexOf(",cn="))
                                        ' NZ is given GetType(String) here, unlike the Array type
                                        ' used for delegates in the other mapping.
                                        Dim tmpobj2 = NZ(row("publicdelegates"), GetType(String))
                                        .HasDelegates = (Not tmpobj2 Is Nothing)
                                        If TypeOf tmpobj2 Is Array Then
                                            .Delegates = New ArrayList
                                            .Delegates.AddRange(tmpobj2)
                                        ElseIf TypeOf tmpobj2 Is String Then
                                            .Delegates = New ArrayList
                                            .Delegates.Add(tmpobj2)

                                        End If

                                        .LegacyExchangeDN = NZ(row("legacyexchangedn"), GetType(String))
                                        ' get mailbox size 
                                        Dim tmpsource = NZ(row("url"), GetType(Array))
                                        ' Scans the url values for the first one starting with
                                        ' "MailboxSize:", ignoring case.
                                        If TypeOf tmpsource Is Array Then
                                            For Each tmpValue As String In tmpsource

                                                If tmpValue.StartsWith("MailboxSize:", StringComparison.OrdinalIgnoreCase) Then
                                                    ' Skips the 12-character prefix; "MailboxSize:2048"
                                                    ' gives 2048. A non-numeric remainder throws and
                                                    ' fails the row.
                                                    .MailboxSize = Long.Parse(tmpValue.Substring(12))
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End With
                                End If

                                ' mySelection is set with New above, so this test passes whenever
                                ' mapping finishes.
                                If mySelection IsNot Nothing Then
                                    '#################################################################################
                                    ' we do provide a validation step.
                                    '#################################################################################
                                    If Not MigWizard.ValidateSourceSelections(mySelection, failedSelections) Then
                                        ' The selection is added only when
                                        ' ValidateSourceSelections returns False. The validator
                                        ' also receives failedSelections, so it can add its own
                                        ' messages.
                                        migrationPack.MigrationSelections.Add(mySelection)

                                    End If

                                    '#################################################################################
                                Else
                                    failedSelections.Add("The following user, " & mySelection.SourceRecipient.DN & ", failed to be selected for migration. [34556]")
                                End If

                            Catch ex As Exception

                                ' Names the row by its distinguishedname column, since the
                                ' recipient may be only partly built.
                                failedSelections.Add("The following user, " & row("distinguishedname") & ", failed to be selected for migration; " & ex.ToString)
                            End Try
                        End If
                    Next
                    ' Same rebuild as in the Office 365 branch: remember the selected sub item 1
                    ' values, reload every selection, and reselect the matches.
                    Try

                        lstvSourceSelectionsLV.BeginUpdate()

                        Dim seletedItems As New List(Of String)
                        For Each item As UltraListViewItem In lstvSourceSelectionsLV.SelectedItems
                            seletedItems.Add(item.SubItems(1).Value)
                        Next

                        lstvSourceSelectionsLV.Items.Clear()
                        ' Rows that were skipped or failed are absent because they were never
                        ' added to the pack.
                        Dim lvItems As UltraListViewItem() = migrationPack.MigrationSelections.GetListViewItems_SourceSelections
                        lstvSourceSelectionsLV.Items.AddRange(lvItems)

                        Dim lvSeletedItems As New List(Of UltraListViewItem)
                        For Each item As UltraListViewItem In lstvSourceSelectionsLV.Items
                            For Each SelectItem As String In seletedItems
                                If CStr(item.SubItems(1).Value).Equals(SelectItem, StringComparison.OrdinalIgnoreCase) Then
                                    lstvSourceSelectionsLV.SelectedItems.Add(item)
                                End If
                            Next

                        Next


                        UpdateSelectedMBLabel(lvItems)

                        Dim selectedCount As Integer = lstvSourceSelectionsLV.Items.Count
                        lblRecipisSelectedforMig.Text = String.Format(EnumAndConstant.RecipientSelectedForMigration, selectedCount)

                    Catch ex As Exception
                        Try
                            ' A logging failure is caught by the empty Catch that follows.
                            File.AppendAllText(My.Application.Info.DirectoryPath & "\" & "UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - " & "Current Method: " &
                                               "FormMigrationLight.DoSourceObjectBrowse2" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                        Catch

                        End Try
                    End Try
                Finally
                    ' Runs on every exit from the Try, including the Return after a failed
                    ' selection fetch, so the screen is never left locked.
                    lstvSourceSelectionsLV.EndUpdate()
                    lblSourceSelections.Hide()
                    pbarSourceSelections.Hide()
                    '###############################################################

                    butLoadSourceObjectsFromSavedSelections.Enabled = True
                    ' Like Next below, enabled only when at least one selection remains in the
                    ' list.
                    butReportSourceObjects.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                    butImportSourceObjectsFromCVS.Enabled = True
                    butBrowseForSourceObjects.Enabled = True
                    cmdrecipselectnone.Enabled = True
                    CmdRecipSelectall.Enabled = True
                    butBack.Enabled = True
                    btnNext.Enabled = lstvSourceSelectionsLV.Items.Count > 0
                    Cursor = Cursors.Default
                    '###############################################################
                End Try
            End If

            ' Reached after processing, and also directly when the browser was cancelled or
            ' returned no rows.
            GroupSourceRecipientScreen()

            ' Reports both mapping failures and any messages the validator added.
            If failedSelections IsNot Nothing AndAlso failedSelections.Count Then


                Dim failedSelectionDialog As New FrmFailedValidation
                failedSelectionDialog.FailedSelections = failedSelections
                failedSelectionDialog.ShowDialog()
                failedSelectionDialog.Dispose()
            End If
        End If
    End Sub
#End Region


End Class  'FormMigrationLight
