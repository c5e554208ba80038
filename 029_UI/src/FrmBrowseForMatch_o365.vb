' Shows a dialog for finding Office 365 users or mailboxes through Office365Helper and returning
' the chosen ones to the caller, who sets Office365Helper and OperatingMode before showing it.
' Load shapes the form for the mode. cmdSearch_Click runs a live search and fills LvSearchResults
' with rows whose Tag holds the found object. OK_Button_Click either returns one MsolUser directly
' or passes a UPN list or the selected rows to a BackgroundWorker. Each worker resolves entries to
' MSOL user and mailbox pairs and reports them through ReportProgress codes (55 lock UI, 11 set
' up, 2 found, 44 failed, 22 step), which the UI-thread ProgressChanged handlers turn into
' SelectedItems, counters and progress display. The completed handlers close with OK when at least
' one pair was found, and otherwise re-enable the form.
Imports System.ComponentModel
Imports System.Text.RegularExpressions

Public Class FrmBrowseForMatch_o365

    ''' <summary>
    ''' Selects how Load configures the form and which path OK and search take; the values are not
    ''' in declaration order, so compare by name and not by position.
    ''' </summary>
    Public Enum Mode
        BrowseForMatch = 1
        BrowseForSourceO365Users = 2
        ''' <summary>
        ''' None is the default value of _OperatingMode, and Load cancels the dialog when it is
        ''' still None.
        ''' </summary>
        None = 11
        BrowseForExchangeMailbox = 3
    End Enum
    ''' <summary>
    ''' Must be assigned before the form loads, because every search and both workers call into it,
    ''' and Load cancels the dialog if it is Nothing.
    ''' </summary>
    Public Office365Helper As Office365Helper
    ''' <summary>
    ''' Returned through SelectedItem; set directly in BrowseForMatch mode and by the mailbox
    ''' worker's success handler otherwise.
    ''' </summary>
    Private _SelectedMSOLItem As Ellerix.MSOL.MsolUser = Nothing
    ''' <summary>
    ''' Replaced with a new case-insensitive dictionary before each worker run and keyed by mailbox
    ''' ExternalDirectoryObjectId, so duplicates of the same directory object collapse into one
    ''' entry.
    ''' </summary>
    Private _SelectedItems As Dictionary(Of String, SelectedItem)
    Private _OperatingMode As Mode = Mode.None
    ''' <summary>
    ''' Holds the list-entry tab after Load removes it, in the modes that only browse search
    ''' results.
    ''' </summary>
    Private _HiddenTabPage As TabPage = Nothing
    ''' <summary>
    ''' Set by TabControl1_Selected; decides whether OK in the source-users mode parses the UPN text
    ''' box or uses the selected rows.
    ''' </summary>
    Private _SpecifyTabSelected As Boolean = False
    ''' <summary>
    ''' Filled with failure messages (code 44) by the parse worker and cleared before each worker
    ''' run.
    ''' </summary>
    Private _parseErrors As New List(Of String)
    ''' <summary>
    ''' The three counters are reset by progress code 11 and only feed the status label text.
    ''' </summary>
    Private _TotalFound As Integer = 0
    Private _TotalNotFound As Integer = 0
    Private _TotalToSearch As Integer = 0

    Public Property OperatingMode() As Mode
        Get
            Return _OperatingMode
        End Get
        Set(ByVal value As Mode)
            _OperatingMode = value
        End Set
    End Property

    Public ReadOnly Property SelectedItems() As Dictionary(Of String, SelectedItem)
        Get
            Return _SelectedItems
        End Get
    End Property

    ''' <summary>
    ''' Single MsolUser result: the selected row in BrowseForMatch mode, or the last resolved user
    ''' in BrowseForExchangeMailbox mode.
    ''' </summary>
    Public ReadOnly Property SelectedItem() As Ellerix.MSOL.MsolUser
        Get
            Return _SelectedMSOLItem
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim _idsToSelect As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) 'List of valid Emails to select
        ' BrowseForMatch needs no lookup because each row's Tag already holds the MsolUser, so the
        ' dialog can close at once.
        If _OperatingMode = Mode.BrowseForMatch Then
            If LvSearchResults.SelectedItems.Count = 0 Then
                MsgBox("You must select one object from the search results list. Please make a selection and try again.", MsgBoxStyle.Exclamation, "Invalid data")
                Exit Sub
            End If
            Me.DialogResult = Windows.Forms.DialogResult.OK
            ' MultiSelect is off in this mode, so index 0 is the only selection.
            _SelectedMSOLItem = CType(LvSearchResults.SelectedItems(0).Tag, Ellerix.MSOL.MsolUser)
            Me.Close()
        ElseIf _OperatingMode = Mode.BrowseForExchangeMailbox Then
            If LvSearchResults.SelectedItems.Count <> 0 Then
                ' A second click while the worker runs only beeps instead of starting an
                ' overlapping run that would share _SelectedItems.
                If Not BgwSelectMailboxes.IsBusy Then
                    'Clear the list of parsing errors
                    _parseErrors.Clear()
                    'Clear the list of selected MSOL Users
                    _SelectedItems = New Dictionary(Of String, SelectedItem)(StringComparer.OrdinalIgnoreCase)
                    ' Copied to a list because the worker thread must not enumerate the ListView's
                    ' live SelectedItems collection.
                    Dim selectList As List(Of ListViewItem) = LvSearchResults.SelectedItems.Cast(Of Windows.Forms.ListViewItem).ToList()
                    'Start the select background worker
                    BgwSelectMailboxes.RunWorkerAsync(selectList)
                Else
                    Beep()
                End If
            Else
                MsgBox("You must select one object from the search results list. Please make a selection and try again.", MsgBoxStyle.Exclamation, "Invalid data")
            End If
        Else
            ' Reached in BrowseForSourceO365Users mode, the only mode that keeps the list-entry
            ' tab.
            If _SpecifyTabSelected Then
                'User is migrating list of users
                'Parse the list of UPN's from the text box and build a dictionary of valid unique email addresses
                'Validate input string
                If Me.TxtListOfUPNs.Text = "" Then
                    MsgBox("You must specify a list of UPN's in order to use this feature. Please specify a valid list of UPN's and try again.", MsgBoxStyle.Exclamation, "Invalid data")
                    Exit Sub
                End If
                ' Each trimmed line that matches the pattern becomes a key; other lines are
                ' dropped without a message.
                Using sr As New IO.StringReader(Me.TxtListOfUPNs.Text)
                    Dim line As String = String.Empty
                    'Build our regex for matching email addresses
                    Dim rx1 As New Regex("^\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*$", RegexOptions.Singleline)
                    Do
                        line = sr.ReadLine()
                        If line IsNot Nothing Then
                            'If the line is an email address, add to the list
                            If rx1.IsMatch(line.Trim) Then _idsToSelect(line.Trim) = Nothing
                        End If
                    Loop Until line Is Nothing
                End Using
                'Validate list of UPN's we have to select
                If _idsToSelect.Count = 0 Then
                    ' Shown when every line failed the pattern, for example a list of display
                    ' names only.
                    MsgBox("After parsing the list of email addresses, no valid email addresses were found in the text provided. Please check your input and try again.", MsgBoxStyle.Exclamation, "No email addresses found!")
                    Exit Sub
                Else
                    'Process the list of valid email addresses
                    If Not BgwParse.IsBusy Then
                        'Clear the list of parsing errors
                        _parseErrors.Clear()
                        'Clear the list of selected O365 Users
                        _SelectedItems = New Dictionary(Of String, SelectedItem)(StringComparer.OrdinalIgnoreCase)
                        'Start the parse background worker
                        BgwParse.RunWorkerAsync(_idsToSelect)
                    Else
                        ' A parse run is already in progress, so this click is ignored.
                        Beep()
                    End If
                End If
            Else
                'User is migrating users from list of exchange mailboxes
                If LvSearchResults.SelectedItems.Count <> 0 Then
                    If Not BgwSelectMailboxes.IsBusy Then
                        'Clear the list of parsing errors
                        _parseErrors.Clear()
                        'Clear the list of selected MSOL Users
                        _SelectedItems = New Dictionary(Of String, SelectedItem)(StringComparer.OrdinalIgnoreCase)
                        Dim selectList As List(Of ListViewItem) = LvSearchResults.SelectedItems.Cast(Of Windows.Forms.ListViewItem).ToList()
                        'Start the select background worker
                        BgwSelectMailboxes.RunWorkerAsync(selectList)
                    Else
                        Beep()
                    End If
                Else
                    MsgBox("You must select one or more objects from the search results list. Please make a selection and try again.", MsgBoxStyle.Exclamation, "Invalid data")
                End If
            End If
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmBrowseForMatcho365_Load(sender As Object, e As EventArgs) Handles Me.Load
        'Ensure there is an Office365Helper object or we have a problem!
        If Me.Office365Helper Is Nothing Then
            '#Fatal closing error
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
        If _OperatingMode = Mode.None Then
            '#Fatal closing error
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        End If
        'Setup the form for browse for source o365 users
        If _OperatingMode = Mode.BrowseForSourceO365Users Then
            ' Only this mode allows several rows to be selected and keeps the list-entry tab,
            ' which is why Load exits here.
            LvSearchResults.MultiSelect = True
            MainHeader.Text = "Browse for source Office 365 mailboxes"
            Sfilter.Enabled = False
            LvSearchResults.Columns(2).Text = "Mailbox Type"
            Exit Sub
        ElseIf _OperatingMode = Mode.BrowseForExchangeMailbox Then
            'Remove the Specify list tab
            _HiddenTabPage = TabControl1.TabPages.Item("TabPage2")
            ' The removed page is kept in _HiddenTabPage, so only the search tab (index 0) stays
            ' reachable.
            TabControl1.TabPages.Remove(_HiddenTabPage)
            LvSearchResults.MultiSelect = False
            MainHeader.Text = "Browse for matching Office 365 mailbox"
            Sfilter.Enabled = False
            LvSearchResults.Columns(2).Text = "Mailbox Type"
        Else
            ' BrowseForMatch mode: the only mode that leaves Sfilter enabled, because
            ' cmdSearch_Click requires a filter only here.
            LvSearchResults.MultiSelect = False
            'Remove the Specify list tab
            _HiddenTabPage = TabControl1.TabPages.Item("TabPage2")
            TabControl1.TabPages.Remove(_HiddenTabPage)
            MainHeader.Text = "Browse for matching Office 365 user"
            ' Column 2 shows IsLicensed here, matching what DoBrowseForMatch writes into the third
            ' subitem.
            LvSearchResults.Columns(2).Text = "Is Licensed"
        End If
    End Sub

    Private Sub cmdSearch_Click(sender As Object, e As EventArgs) Handles cmdSearch.Click
        ' Only BrowseForMatch uses Sfilter, so the other modes skip this check.
        If _OperatingMode = Mode.BrowseForMatch Then
            'Check one is selected
            If Sfilter.SelectedIndex = -1 Then
                MsgBox("You must select a filter from the drop down menu.", MsgBoxStyle.Information, "Missing filter")
                Exit Sub
            End If
        End If
        'Check search string is present
        If Me.SSearchString.Text = String.Empty Then
            MsgBox("You must specify a search string.", MsgBoxStyle.Information, "Missing search string")
            Exit Sub
        End If
        ' Any exception from the live search is shown to the user instead of ending the dialog.
        Try
            Cursor = Cursors.WaitCursor
            ' Old rows are cleared first so a failed search leaves an empty list rather than stale
            ' results.
            LvSearchResults.Items.Clear()
            ' OK stays disabled until a row is selected again, which
            ' LvSearchResults_SelectedIndexChanged handles.
            OK_Button.Enabled = False
            If _OperatingMode = Mode.BrowseForMatch Then
                DoBrowseForMatch()
            Else
                DoBrowseForMailbox()
            End If
        Catch ex As Exception
            MsgBox("Error during search. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
        Finally
            Cursor = Cursors.Default
            ' Updated in Finally so the count also reflects an empty list after an error.
            lblResults.Text = "Search results " & LvSearchResults.Items.Count.ToString
        End Try
    End Sub

    ''' <summary>
    ''' Used for both mailbox modes; the result count is limited by SMaxResults.
    ''' </summary>
    Private Sub DoBrowseForMailbox()
        ' A Nothing result adds no rows, so the list stays empty.
        Dim listMailBoxes As List(Of Ellerix.MSOL.Office365Mailbox) = Me.Office365Helper.DoLiveMailboxSearch(Me.SSearchString.Text, Convert.ToInt32(Me.SMaxResults.Value))
        If Not listMailBoxes Is Nothing Then
            Dim lvItems As New List(Of ListViewItem)
            For Each mbx As Ellerix.MSOL.Office365Mailbox In listMailBoxes
                'Filter the list to remove non-migratable items
                If mbx.DisplayName.StartsWith("EllerixService") = False AndAlso mbx.DisplayName.StartsWith("DRU_") = False AndAlso mbx.DisplayName.StartsWith("Discovery Search Mailbox") = False Then
                    ' The third subitem is RecipientTypeDetails, which matches the "Mailbox Type"
                    ' header set in Load.
                    Dim lviTemp As New ListViewItem(New String() {mbx.DisplayName, mbx.UserPrincipalName, mbx.RecipientTypeDetails})
                    lviTemp.Tag = mbx
                    lvItems.Add(lviTemp)
                End If
            Next
            ' Rows are added in one AddRange inside BeginUpdate and EndUpdate so the ListView
            ' redraws once.
            If lvItems.Count <> 0 Then
                LvSearchResults.BeginUpdate()
                LvSearchResults.Items.AddRange(lvItems.ToArray)
                LvSearchResults.EndUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps Sfilter index 0 to 3 onto All, Enabled, Disabled and Unlicensed users; any other index
    ''' leaves listUsers Nothing and no rows are added.
    ''' </summary>
    Private Sub DoBrowseForMatch()
        Dim listUsers As List(Of Ellerix.MSOL.MsolUser) = Nothing
        Select Case Me.Sfilter.SelectedIndex
            Case 0
                listUsers = Me.Office365Helper.DoLiveSearch(Me.SSearchString.Text, Convert.ToInt32(SMaxResults.Value), Office365Helper.SearchFilter.All_Users)
            Case 1
                listUsers = Me.Office365Helper.DoLiveSearch(Me.SSearchString.Text, Convert.ToInt32(SMaxResults.Value), Office365Helper.SearchFilter.Enabled_Users)
            Case 2
                listUsers = Me.Office365Helper.DoLiveSearch(Me.SSearchString.Text, Convert.ToInt32(SMaxResults.Value), Office365Helper.SearchFilter.Disabled_Users)
            Case 3
                listUsers = Me.Office365Helper.DoLiveSearch(Me.SSearchString.Text, Convert.ToInt32(SMaxResults.Value), Office365Helper.SearchFilter.Unlicensed_Users)
        End Select

        If Not listUsers Is Nothing Then
            Dim lvItems As New List(Of ListViewItem)
            For Each user As Ellerix.MSOL.MsolUser In listUsers
                'Filter the list to remove migration helper users
                If user.DisplayName.StartsWith("EllerixService") = False AndAlso user.DisplayName.StartsWith("DRU_") = False Then
                    ' Each row keeps the MsolUser in Tag, which OK_Button_Click returns in
                    ' BrowseForMatch mode.
                    Dim lviTemp As New ListViewItem(New String() {user.DisplayName, user.UserPrincipalName, CStr(user.IsLicensed)})
                    lviTemp.Tag = user
                    lvItems.Add(lviTemp)
                End If
            Next
            If lvItems.Count <> 0 Then
                LvSearchResults.BeginUpdate()
                LvSearchResults.Items.AddRange(lvItems.ToArray)
                LvSearchResults.EndUpdate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables OK on every selection change, including when the selection is cleared;
    ''' OK_Button_Click then rejects an empty selection.
    ''' </summary>
    Private Sub LvSearchResults_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LvSearchResults.SelectedIndexChanged
        OK_Button.Enabled = True
    End Sub

    ''' <summary>
    ''' Index 0 is the search tab and index 1 the list-entry tab, which exists only in source-users
    ''' mode.
    ''' </summary>
    Private Sub TabControl1_Selected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        'Handle the Tab Page select event to toggle the OK button correctly
        Select Case e.TabPageIndex
            Case 0
                lblResults.Visible = True
                ' Switching back to search disables OK until a row is selected again.
                OK_Button.Enabled = False
                _SpecifyTabSelected = False
            ' OK is enabled only when the text box already holds text.
            Case 1
                lblResults.Visible = False
                _SpecifyTabSelected = True
                If Me.TxtListOfUPNs.Text <> "" Then
                    OK_Button.Enabled = True
                Else
                    OK_Button.Enabled = False
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Keeps OK in step with the text box contents after editing ends, the same rule TextChanged
    ''' applies.
    ''' </summary>
    Private Sub TxtListOfUPNs_AfterExitEditMode(sender As Object, e As EventArgs) Handles TxtListOfUPNs.AfterExitEditMode
        'Handle case where user pastes text in
        If Me.TxtListOfUPNs.Text <> "" Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    Private Sub TxtListOfUPNs_TextChanged(sender As Object, e As EventArgs) Handles TxtListOfUPNs.TextChanged
        If Me.TxtListOfUPNs.Text <> "" Then
            OK_Button.Enabled = True
        Else
            OK_Button.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and touches no controls; everything for the UI goes through
    ''' ReportProgress codes handled in BgwParse_ProgressChanged.
    ''' </summary>
    Private Sub BgwParse_DoWork(sender As Object, e As DoWorkEventArgs) Handles BgwParse.DoWork
        Dim bw As BackgroundWorker = CType(sender, BackgroundWorker)
        If e.Argument IsNot Nothing Then
            Dim validIds As Dictionary(Of String, Object) = CType(e.Argument, Dictionary(Of String, Object))
            'Update the progress bar - initial setup
            bw.ReportProgress(55)
            ' Code 11 carries the number of unique addresses, which becomes the progress bar
            ' maximum.
            bw.ReportProgress(11, validIds.Count)
            'Loop through the list, and for each valid UPN we query office 365, ensuring it's an exchange enabled user, and build an O365 User.
            For Each mail As String In validIds.Keys
                ' Each address is wrapped on its own so one failed lookup reports code 44 and the
                ' loop continues with the next address.
                Try
                    Dim MSol_User As Ellerix.MSOL.MsolUser = Nothing
                    ' Resolving takes two steps: the mailbox by UPN, then the MSOL user through
                    ' the mailbox's ExternalDirectoryObjectId.
                    Dim Mailbox As Ellerix.MSOL.Office365Mailbox = Me.Office365Helper.DoLiveMailboxSearchOnUPN(mail)
                    If Mailbox IsNot Nothing Then
                        MSol_User = Me.Office365Helper.FindMSOLUserByObjectID_Live(Mailbox.ExternalDirectoryObjectId)
                        If MSol_User IsNot Nothing Then
                            bw.ReportProgress(2, New SelectedItem(MSol_User, Mailbox))
                        Else
                            ' Failures are sent as plain strings because the parse handler casts
                            ' UserState to String.
                            bw.ReportProgress(44, "Could not locate corresponding MSOL User " & Mailbox.ExternalDirectoryObjectId & " for the selected Exchange mailbox. Please verify both the mailbox and its corresponding MSOL User is present in this tenant")
                        End If
                    Else
                        bw.ReportProgress(44, "The email address " & mail & " could not be located in this Office 365 tenant and therefore cannot be selected at this time")
                    End If
                Catch exc As Exception
                    bw.ReportProgress(44, exc.Message)
                End Try
                ' Reported after every address, whether it succeeded or not, so three addresses
                ' move the bar from 0 to its maximum of 3.
                bw.ReportProgress(22)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread; the ProgressPercentage value is used as a message code, not as a
    ''' percentage.
    ''' </summary>
    Private Sub BgwParse_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BgwParse.ProgressChanged
        Select Case e.ProgressPercentage
            Case 2 'A Successfully created user
                _TotalFound += 1
                ' A duplicate ExternalDirectoryObjectId still counts toward _TotalFound but adds
                ' no second entry.
                If SelectedItems.ContainsKey(CType(e.UserState, SelectedItem).Mailbox.ExternalDirectoryObjectId) = False Then
                    _SelectedItems.Add(CType(e.UserState, SelectedItem).Mailbox.ExternalDirectoryObjectId, CType(e.UserState, SelectedItem))
                End If
            Case 11 'Setup the progress bar
                With PbStatus
                    .Value = 0
                    .Visible = True
                    ' Code 11 arrives before any step code, so the bar is sized before the first
                    ' increment.
                    .Maximum = CInt(e.UserState)
                End With
                _TotalFound = 0
                _TotalNotFound = 0
                _TotalToSearch = 0
                _TotalToSearch = CInt(e.UserState) 'Kept seperate due to limitations in the progress bar - prevent reset error
                'Set the label text and display it
                With lbllistStatus
                    .Text = String.Empty
                    .Visible = True
                    .Text = "Importing and checking list of email addresses"
                End With
            Case 22 'Increment progress bar
                Try
                    ' An increment past Maximum throws, and the Catch here ignores it.
                    PbStatus.Value += 1
                    lbllistStatus.Text = "Importing and checking list of email addresses" & " - Total to search:" & _TotalToSearch.ToString & ", Total Found:" & _TotalFound.ToString & ", Total Not found:" & _TotalNotFound.ToString
                    lbllistStatus.Refresh()
                Catch ex As Exception
                    '#Muted async error
                End Try
            ' The message is kept in _parseErrors rather than shown, so a long list does not open
            ' one dialog per failure.
            Case 44 'Failed to create user join
                _TotalNotFound += 1
                _parseErrors.Add(CType(e.UserState, String))
            ' Locks the tabs and both buttons so the list and selection cannot change while the
            ' worker runs.
            Case 55 'Replace UI with wait cursor
                TabControl1.Enabled = False
                OK_Button.Enabled = False
                Cancel_Button.Enabled = False
                Me.Cursor = Cursors.WaitCursor
        End Select
    End Sub

    ''' <summary>
    ''' Runs after the last progress event has been handled, so _SelectedItems is complete here.
    ''' </summary>
    Private Sub BgwParse_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BgwParse.RunWorkerCompleted
        'Hide status controls
        PbStatus.Visible = False
        lbllistStatus.Visible = False
        Me.Cursor = Cursors.Default
        ' With no matches, the controls are re-enabled so the user can edit the list and press OK
        ' again.
        If _SelectedItems.Count = 0 Then
            MsgBox("None of the addresses provided were found in this Office 365 tenant. Please check your list and try again.", MsgBoxStyle.Exclamation, "Nothing found")
            TabControl1.Enabled = True
            OK_Button.Enabled = True
            Cancel_Button.Enabled = True
            Exit Sub
        Else
            ' At least one pair was found; the caller reads SelectedItems after the dialog returns
            ' OK.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same protocol as BgwParse_DoWork, but each entry is a selected ListViewItem whose Tag
    ''' already holds the mailbox, so only the MSOL user lookup is needed.
    ''' </summary>
    Private Sub BgwSelectMailboxes_DoWork(sender As Object, e As DoWorkEventArgs) Handles BgwSelectMailboxes.DoWork
        Dim bw As BackgroundWorker = CType(sender, BackgroundWorker)
        If e.Argument IsNot Nothing Then
            Dim mailBoxId As List(Of ListViewItem) = CType(e.Argument, List(Of ListViewItem))
            'Update the progress bar - initial setup
            bw.ReportProgress(55)
            bw.ReportProgress(11, mailBoxId.Count)
            'Loop through the list, and for each selected mailbox we query Azure AD and return the selected item
            For Each lvi As ListViewItem In mailBoxId
                Try
                    Dim MSol_User As Ellerix.MSOL.MsolUser = Nothing
                    ' Rows come only from DoBrowseForMailbox, whose Tag is always an
                    ' Office365Mailbox.
                    Dim Mailbox As Ellerix.MSOL.Office365Mailbox = CType(lvi.Tag, Ellerix.MSOL.Office365Mailbox)
                    MSol_User = Me.Office365Helper.FindMSOLUserByObjectID_Live(Mailbox.ExternalDirectoryObjectId)
                    If MSol_User IsNot Nothing Then
                        bw.ReportProgress(2, New SelectedItem(MSol_User, Mailbox))
                    Else
                        ' This failure is sent as an Exception object; the mailbox progress
                        ' handler calls ToString on UserState, so both strings and exceptions can
                        ' be displayed.
                        bw.ReportProgress(44, New Exception("Could not locate corresponding MSOL User " & Mailbox.ExternalDirectoryObjectId & " for the selected Exchange mailbox. Please verify both the mailbox and its corresponding MSOL User is present in this tenant"))
                    End If
                Catch exc As Exception
                    bw.ReportProgress(44, exc.Message)
                End Try
                ' One step per selected row, whether it succeeded or failed, keeps the bar in line
                ' with the maximum sent by code 11.
                bw.ReportProgress(22)
            Next

        End If
    End Sub

    ''' <summary>
    ''' Uses the same codes as BgwParse_ProgressChanged, but also fills _SelectedMSOLItem and shows
    ''' each failure right away.
    ''' </summary>
    Private Sub BgwSelectMailboxes_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BgwSelectMailboxes.ProgressChanged
        Select Case e.ProgressPercentage
            Case 2 'A Successfully created user
                ' _SelectedMSOLItem is overwritten on each success, so it ends as the last user
                ' found; with MultiSelect off that is the only one.
                _TotalFound += 1
                If SelectedItems.ContainsKey(CType(e.UserState, SelectedItem).Mailbox.ExternalDirectoryObjectId) = False Then
                    _SelectedItems.Add(CType(e.UserState, SelectedItem).Mailbox.ExternalDirectoryObjectId, CType(e.UserState, SelectedItem))
                End If
                'Store an MSOL for selectmatch
                _SelectedMSOLItem = CType(e.UserState, SelectedItem).MsolUser
            Case 11 'Setup the progress bar
                With PbStatus
                    .Value = 0
                    .Visible = True
                    .Maximum = CInt(e.UserState)
                End With
                _TotalFound = 0
                _TotalNotFound = 0
                _TotalToSearch = 0
                _TotalToSearch = CInt(e.UserState) 'Kept seperate due to limitations in the progress bar - prevent reset error
                'Set the label text and display it
                With lbllistStatus
                    .Text = String.Empty
                    .Visible = True
                    .Text = "Processing selected users..."
                End With
            Case 22 'Increment progress bar
                Try
                    PbStatus.Value += 1
                    lbllistStatus.Text = "Processing selected users" & " - Total to process:" & _TotalToSearch.ToString & ", Total completed:" & _TotalFound.ToString & ", Total failed:" & _TotalNotFound.ToString
                    lbllistStatus.Refresh()
                Catch ex As Exception
                    '#Muted async error
                End Try
            ' Each failure opens its own message box while the worker keeps processing the
            ' remaining rows.
            Case 44 'Failed to create user join
                _TotalNotFound += 1
                MsgBox("An error occurred making a selection. The error was: " & e.UserState.ToString, MsgBoxStyle.Critical, "Error")
            ' Also hides lblResults; BgwSelectMailboxes_RunWorkerCompleted shows it again.
            Case 55 'Replace UI with wait cursor
                TabControl1.Enabled = False
                OK_Button.Enabled = False
                Cancel_Button.Enabled = False
                lblResults.Visible = False
                Me.Cursor = Cursors.WaitCursor
        End Select
    End Sub

    ''' <summary>
    ''' Same outcome rule as the parse worker: close with OK if anything was resolved, otherwise
    ''' restore the controls for another try.
    ''' </summary>
    Private Sub BgwSelectMailboxes_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BgwSelectMailboxes.RunWorkerCompleted
        'Hide status controls
        PbStatus.Visible = False
        lbllistStatus.Visible = False
        lblResults.Visible = True 'Toggle visible attribute of control on tab change
        Me.Cursor = Cursors.Default
        If _SelectedItems.Count = 0 Then
            MsgBox("None of the selections made were found in this Office 365 tenant. Please check your selections and try again.", MsgBoxStyle.Exclamation, "Nothing found")
            TabControl1.Enabled = True
            OK_Button.Enabled = True
            Cancel_Button.Enabled = True
            Exit Sub
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
