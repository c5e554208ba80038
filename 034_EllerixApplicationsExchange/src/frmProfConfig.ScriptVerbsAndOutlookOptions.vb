' Handles part of a profile configuration form: picking a post-script, wiring the RPC encryption,
' cached-mode slider and Outlook-running options, and jumping to tab pages. When a non-.exe script
' is picked, its file extension is resolved through HKEY_CLASSES_ROOT to shell verbs by
' GetVerbsForDocument. The browse handler then splits the chosen verb's command line into an
' engine path for txtPostScript and an argument string for txtPostScriptParameters. The other
' handlers keep dependent controls enabled, checked or labelled to match the control that changed.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinTabControl

Partial Public Class frmProfConfig
  Inherits KryptonForm

  Private Sub btnBrowsePostScript_Click(sender As Object, e As EventArgs) Handles btnBrowsePostScript.Click
    ' Parameters belong to the previous script, so they are cleared once the user confirms. This
    ' happens before the file dialog opens, so they stay cleared even if the dialog is cancelled.
    If txtPostScriptParameters.Text <> "" Then
      If KryptonMessageBox.Show(Me,
                                "Your existing script parameters will be removed if you select a different script.  Are you sure you want to do this?", "Select script/exe", MessageBoxButtons.YesNo,
                                MessageBoxIcon.Question) = DialogResult.No Then Return
      txtPostScriptParameters.Text = ""
    End If

    Dim fod As OpenFileDialog = New OpenFileDialog()
    fod.Title = "Select a script or program"
    fod.AddExtension = True
    fod.AutoUpgradeEnabled = True
    fod.CheckFileExists = True
    fod.CheckPathExists = True
    fod.DefaultExt = ".exe"
    fod.DereferenceLinks = True
    fod.Filter = "Script Files|*.vbs;*.wsh;*.bat;*.cmd|Executable Files (*.exe)|*.exe|All files (*.*)|*.*"
    fod.FilterIndex = 0
    fod.Multiselect = False

    If fod.ShowDialog(Me) = DialogResult.OK Then
      ' An .exe is used directly as the program. Any other file needs an associated engine, which
      ' is found from its registry shell verbs.
      If Not fod.FileName.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) Then
        'Get the verbs associated with this file
        Dim scriptFile As String = fod.FileName
        Dim dictVerbs As Dictionary(Of String, String) = GetVerbsForDocument(fod.FileName)

        ' With several verbs, only those whose command line mentions ".exe" are offered. If none
        ' qualify, no radio button is shown and the check below reports that no verb was selected.
        If dictVerbs.Count > 1 Then
          'Ask the user to select the verb to use
          Dim tdlgVerb As KryptonTaskDialog = New KryptonTaskDialog
          tdlgVerb.CommonButtons = TaskDialogButtons.OK
          tdlgVerb.Content = "Select the verb to use to execute the script:"
          tdlgVerb.Icon = MessageBoxIcon.Question

          For Each kvp As KeyValuePair(Of String, String) In dictVerbs
            If Not String.IsNullOrEmpty(kvp.Value) AndAlso kvp.Value.ToLower.Contains(".exe") Then
              tdlgVerb.RadioButtons.Add(New KryptonTaskDialogCommand With {.Text = kvp.Key, .ExtraText = kvp.Value})
            End If
          Next

          tdlgVerb.WindowTitle = "Choose verb"
          tdlgVerb.ShowDialog(Me)

          'Get the selected verb command line
          If tdlgVerb.DefaultRadioButton Is Nothing Then
            'Nothing was selected
            KryptonMessageBox.Show(Me, "No verb was selected.  Please browse for the script again and choose an appropriate verb.", "Verb required", MessageBoxButtons.OK,
                                   MessageBoxIcon.Exclamation)
            ' Each early return disposes the dialog itself, because the shared cleanup at the end
            ' is skipped.
            fod.Dispose()
            Return
          End If
          ' The quotes around the engine path are optional. Tracing `"C:\Tools\run.exe" "%1" %*`
          ' gives exe = C:\Tools\run.exe and args = `"%1" %*`.
          Dim verbMatch As Match = Regex.Match(tdlgVerb.DefaultRadioButton.ExtraText, """?(?<exe>(?:[^!/<>?*""]+\\)?[^:\\!/<>?*""]+\.[^:\\!/<>?*""]+)""?\s*(?<args>.+$)", RegexOptions.Compiled)
          txtPostScript.Text = verbMatch.Groups("exe").Value
          Dim params As String = verbMatch.Groups("args").Value
          params = params.Replace("%1", scriptFile)
          params = params.Replace("%*", "")
          txtPostScriptParameters.Text = params
          txtPostScriptParameters.Text = Regex.Replace(txtPostScriptParameters.Text, "^\s+", "")
          tdlgVerb = Nothing

        ElseIf dictVerbs.Count = 1 Then
          ' Unlike the multi-verb pattern, this one needs the engine path in double quotes. The
          ' single verb is used without asking and without the ".exe" filter.
          Dim verbMatch As Match = Regex.Match((New List(Of String)(dictVerbs.Values))(0), """(?<exe>[^!:/<>?*""].+?)""\s*(?<args>.+$)", RegexOptions.Compiled)
          txtPostScript.Text = verbMatch.Groups("exe").Value
          Dim params As String = verbMatch.Groups("args").Value
          params = params.Replace("%1", scriptFile)
          params = params.Replace("%*", "")
          txtPostScriptParameters.Text = params
          txtPostScriptParameters.Text = Regex.Replace(txtPostScriptParameters.Text, "^\s+", "")
        Else
          'no verb exists
          KryptonMessageBox.Show(Me, "Unable to determine the engine associated with the selected file.  Try browsing for the script engine EXE and making your script file the first parameter.",
                                 "Associated exe not found", MessageBoxButtons.OK,
                                 MessageBoxIcon.Exclamation)
          fod.Dispose()
          Return
        End If
      Else
        txtPostScript.Text = fod.FileName
      End If
    End If
    fod.Dispose()
    fod = Nothing
  End Sub

  ''' <summary>
  ''' Gets the Shell verbs for a document type and also returns the expanded shell command line for each verb executable and parameters with variables expanded, from the Registry
  ''' </summary>
  ''' <param name="doc">File path of the document to get the verbs for</param>
  ''' <returns>String Dictionary containing the list of verbs in the Key and the associated commandline in the Value</returns>
  Public Function GetVerbsForDocument(doc As String) As Dictionary(Of String, String)
    ' Returns an empty dictionary when the path has no extension, the extension is not registered,
    ' or its ProgID has no shell key.
    Dim dictVerbs As New Dictionary(Of String, String)
    Dim hKey As RegistryKey = Nothing
    Dim ext As String = Path.GetExtension(doc)
    Try
      If ext IsNot Nothing AndAlso ext.Length > 0 Then
        hKey = Registry.ClassesRoot.OpenSubKey(ext)
        If hKey IsNot Nothing Then
          ' The default value of HKCR\<ext> is taken as the ProgID. Verbs are then read from
          ' HKCR\<ProgID>\shell.
          Dim progId As String = hKey.GetValue(String.Empty)
          hKey.Close()
          hKey = Registry.ClassesRoot.OpenSubKey(progId & "\shell")
          If hKey IsNot Nothing Then
            Dim verbs() As String = hKey.GetSubKeyNames()
            For i As Integer = 0 To verbs.Length - 1
              ' The comparison is case-insensitive, so "New", "NEW" and "new" are all skipped.
              If String.Compare(verbs(i), "new", StringComparison.OrdinalIgnoreCase) <> 0 Then ' Exclude "New"
                Try
                  ' A verb without a command subkey is skipped. Any exception raised while reading
                  ' one verb drops only that verb and keeps the loop going.
                  Using hSubKey As RegistryKey = hKey.OpenSubKey(verbs(i) & "\command", False)
                    If hSubKey IsNot Nothing Then
                      ' verb executable is the default entry in command
                      dictVerbs.Add(verbs(i), hSubKey.GetValue(""))
                    End If
                  End Using
                Catch
                  ' The command key for this verb might not exist; ignore this verb
                End Try
              End If
            Next
            hKey.Close()
            ' Clearing the reference stops the Finally block from closing the shell key a second
            ' time. That block still closes whichever key is open if an exception escapes.
            hKey = Nothing
          End If
        End If
      End If
    Finally
      If hKey IsNot Nothing Then hKey.Close()
    End Try

    Return dictVerbs
  End Function

  Private Sub chkMapiAuthAnon_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkMapiAuthAnon.CheckedChanged
    ' When anonymous authentication is checked, all three encryption options are disabled and
    ' unchecked. Unchecking it re-enables them and restores Default as the selection.
    If chkMapiAuthAnon.Checked Then
      optRPCEncryptDefault.Enabled = False
      optRPCEncryptDefault.Checked = False
      optRPCEncryptForceOff.Enabled = False
      optRPCEncryptForceOff.Checked = False
      optRPCEncryptForceOn.Enabled = False
      optRPCEncryptForceOn.Checked = False
    Else
      optRPCEncryptDefault.Enabled = True
      optRPCEncryptDefault.Checked = True
      optRPCEncryptForceOff.Enabled = True
      optRPCEncryptForceOff.Checked = False
      optRPCEncryptForceOn.Enabled = True
      optRPCEncryptForceOn.Checked = False
    End If
  End Sub

  Private Sub chkOutlookRunningPage_Click(sender As Object, e As EventArgs) Handles chkOutlookRunningPage.Click
    ' Clicking the checkbox also opens its settings page.
    Me.tabsMain.SelectedTab = Me.page_OutlookRunning.Tab
  End Sub

  Private Sub trkOstAge2013_ValueChanged(sender As Object, e As EventArgs) Handles trkOstAge2013.ValueChanged
    ' Positions 1 to 6 map to increasing sync windows, and the last one means the whole mailbox.
    ' Any other value leaves the label unchanged.
    Select Case Me.trkOstAge2013.Value
      Case 1
        lblOL2013Age.Text = "1 month"
      Case 2
        lblOL2013Age.Text = "3 months"
      Case 3
        lblOL2013Age.Text = "6 months"
      Case 4
        lblOL2013Age.Text = "12 months"
      Case 5
        lblOL2013Age.Text = "24 months"
      Case 6
        lblOL2013Age.Text = "entire mailbox"
    End Select
  End Sub

  Private Sub trkOstAge2016_ValueChanged(sender As Object, e As EventArgs) Handles trkOstAge2016.ValueChanged
    ' This slider has nine positions and starts at 3 days. Position 4 shows "1 month" here, but
    ' "12 months" on the six-step slider.
    Select Case Me.trkOstAge2016.Value
      Case 1
        lblOL2016age.Text = "3 days"
      Case 2
        lblOL2016age.Text = "1 week"
      Case 3
        lblOL2016age.Text = "2 weeks"
      Case 4
        lblOL2016age.Text = "1 month"
      Case 5
        lblOL2016age.Text = "3 months"
      Case 6
        lblOL2016age.Text = "6 months"
      Case 7
        lblOL2016age.Text = "12 months"
      Case 8
        lblOL2016age.Text = "24 months"
      Case 9
        lblOL2016age.Text = "entire mailbox"
    End Select
  End Sub

  Private Sub btnCachedModeSlider_Click(sender As Object, e As EventArgs) Handles btnCachedModeSlider.Click
    Me.tabsMain.SelectedTab = Me.page_OST_Slider.Tab
  End Sub

  Private Sub chkOutlookRunning_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutlookRunning.CheckedChanged
    ' When the option is turned off, every close action and the reopen choice are unchecked, so no
    ' stale selection is left inside the disabled group.
    grpOutlookOpenActions.Enabled = chkOutlookRunning.Checked
    If Not chkOutlookRunning.Checked Then

      optOutlookRunningCloseWithoutPrompt.Checked = False
      optOutlookRunningPromptAndClose.Checked = False
      optOutlookRunningPromptAndWait.Checked = False

      chkOutlookRunningReopenAfterForceClose.Checked = False
    End If
  End Sub

  Private Sub optOutlookRunningPromptAndClose_CheckedChanged(sender As Object, e As EventArgs) Handles optOutlookRunningPromptAndClose.CheckedChanged
    ' The delay controls apply only to the prompt-then-close action.
    lblOutlookRunningSecondsToDelay.Enabled = optOutlookRunningPromptAndClose.Checked
    txtOutlookRunningDelayValue.Enabled = optOutlookRunningPromptAndClose.Checked
  End Sub

  Private Sub chkOL2016Autodiscover_Click(sender As Object, e As EventArgs) Handles chkOL2016Autodiscover.Click
    Me.tabsMain.SelectedTab = Me.page_OL2016Autodiscover.Tab
  End Sub

  Private Sub optOutlookRunningPromptAndWait_CheckedChanged(sender As Object, e As EventArgs) Handles optOutlookRunningPromptAndWait.CheckedChanged
    'We can only reopen if it's closing, so disable the check box if we are only prompting and waiting.
    chkOutlookRunningReopenAfterForceClose.Enabled = optOutlookRunningCloseWithoutPrompt.Checked OrElse optOutlookRunningPromptAndClose.Checked

    If optOutlookRunningPromptAndWait.Checked Then
      chkOutlookRunningReopenAfterForceClose.Checked = False
    End If
  End Sub

  <DebuggerNonUserCode()>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    ' Designer components are released only on an explicit dispose. The base form's Dispose always
    ' runs afterwards.
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub
End Class
