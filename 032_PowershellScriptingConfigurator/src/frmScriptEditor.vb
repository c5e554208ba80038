' Shows a modal dialog that edits the PowerShell script attached to a ScriptEvent and writes the
' result back into that event. ShowEditor builds the editor text in two parts. First comes a
' commented header: the event description, the variables available at the event's access level and
' a mock-up area. Then come a fixed "Description Break" marker line and the stored script; OK and
' Apply drop everything up to that marker before saving. The _loading flag stays True from
' construction until the Load handler finishes, so the text and combo changes made by ShowEditor
' neither mark the script as changed nor trigger a rebuild. The script can also be round-tripped
' through the external editor registered for .ps1 files via a temp file, with the editing controls
' locked until that process exits.
Imports System.Text
Imports ComponentFactory.Krypton.Toolkit
Imports PowershellScriptExcecutor
Imports ICSharpCode.TextEditor.Document
Imports Microsoft.Win32
Imports System.IO
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Public Class frmScriptEditor

  ''' <summary>
  ''' Shared by all instances, so the explanatory prompt in btnEditISE_Click appears at most once
  ''' per process.
  ''' </summary>
  Public Shared ISEPromptShown As Boolean

  ''' <summary>
  ''' Builds a new editor for scriptEvent, shows it modally and returns how it closed; OK or Apply
  ''' write the changes into scriptEvent itself. Only a HighAccess caller gets an enabled
  ''' access-level combo.
  ''' </summary>
  Public Shared Function ShowEditor(owner As Form, scriptEvent As ScriptEvent, accessLevel As ScriptingLevels) As DialogResult
    Dim ed As New frmScriptEditor
    ed._scriptEvent = scriptEvent

    ed.txtEventName.Text = $"{scriptEvent.EventTrigger.ToString}:{scriptEvent.EventName}"
    ed.cboAccessLevel.SelectedItem = scriptEvent.MinimumScriptLevel
    ed.cboAccessLevel.Enabled = accessLevel = ScriptingLevels.HighAccess
    ' EventEnabled is tested for Nothing first, so the checkbox keeps its designer default when
    ' the event holds no value.
    If scriptEvent.EventEnabled IsNot Nothing Then ed.chkScriptEnabled.Checked = scriptEvent.EventEnabled

    ' An empty description is replaced on the event object itself with the event name.
    If String.IsNullOrEmpty(scriptEvent.EventDescription) Then
      scriptEvent.EventDescription = scriptEvent.EventName
    End If
    Dim reader As New StringReader(scriptEvent.EventDescription)
    Dim str As String = reader.ReadLine()
    Dim sb As New StringBuilder

    While str IsNot Nothing
      ' Every description line becomes a PowerShell comment: "Runs nightly" becomes "# Runs
      ' nightly", while "# Runs nightly" is kept as is.
      If Not str.StartsWith("# ") Then
        sb.AppendLine($"# {str}")
      Else
        sb.AppendLine(str)
      End If
      str = reader.ReadLine
    End While
    sb.AppendLine()
    sb.AppendLine("# The following variables will exist when the script executes:")
    sb.AppendLine()

    ed.lvVariables.Items.Clear()
    ed.grpVariables.ValuesSecondary.Description = ""
    ' Lower access levels are listed first. Only variables at or below the event's minimum level
    ' are written into the script header, but every variable goes into the list view.
    For Each var In scriptEvent.AppVariables.OrderBy(Function(x) x.AccessLevel)
      Dim varName As String = var.Name
      If Not varName.StartsWith("$") Then varName = "$" & varName
      If var.AccessLevel <= scriptEvent.MinimumScriptLevel Then
        If Not String.IsNullOrEmpty(var.VariableType) Then
          Dim vn As String = $"[{var.VariableType}]{varName}"
          ' Continuation lines of a CRLF-separated description are indented by the declaration's
          ' length plus two, so their "#" lines up under the "####". For "[int]$Count" (11
          ' characters), each following line starts with 13 spaces and "#". Bare LF breaks are
          ' left untouched.
          sb.AppendLine(vn & "  #### " & var.Description.Replace(vbCrLf, vbCrLf & Space(vn.Length + 2) & "#"))
        Else
          sb.AppendLine(varName & "  #### " & var.Description.Replace(vbCrLf, vbCrLf & Space(varName.Length + 2) & "#"))
        End If
        sb.AppendLine
      End If

      ' SubItems(0) is the item's own text, so the first column ends up showing the access level.
      ' The second column holds the raw name that listVariables_SelectedIndexChanged displays, and
      ' the description rides in Tag.
      Dim lvi = ed.lvVariables.Items.Add(varName)
      lvi.SubItems.Add(var.Name)
      lvi.SubItems(0).Text = var.AccessLevel.ToString
      lvi.Tag = var.Description
      ' Variables above the event's level are still listed, but in red italics with a tooltip
      ' naming the level they need.
      If var.AccessLevel > scriptEvent.MinimumScriptLevel Then
        ed.grpVariables.ValuesSecondary.Description = "variables in red are not available"
        lvi.ForeColor = Color.Red
        lvi.Font = New Font(lvi.Font, FontStyle.Italic)
        lvi.ToolTipText = $"Variable not available.  Requires script access level of {var.AccessLevel.ToString} or higher."
      End If
    Next

    sb.AppendLine()
    sb.AppendLine("# The variables above can be mocked up here for testing. Script code between here and the 'Description Break:' are discarded on save.")
    ed._descriptionBreak = sb.Length
    sb.AppendLine()
    sb.AppendLine()
    ' btnOk_Click and btnApply_Click search for the phrase "Description Break: Do not remove" from
    ' this line; changing it here or there breaks the split between header and script.
    sb.AppendLine("# ----- Description Break: Do not remove. Add custom comments below here.  Text above this line is removed on save   -----")
    sb.AppendLine()
    sb.AppendLine()
    sb.AppendLine(scriptEvent.EventScript)
    ed.txtScript.Text = sb.ToString
    ' Kept for btnReloadScript_Click, which puts this exact text back.
    ed._originalScript = sb.ToString
    ShowEditor = ed.ShowDialog(owner)
  End Function

  ''' <summary>
  ''' Cached editor command line, shared by all instances; once it is non-empty, later calls skip
  ''' the registry lookup.
  ''' </summary>
  Private Shared ISEPath As String = ""
  ''' <summary>
  ''' Set by a successful launch and cleared by EditorExited; btnCancel_Click treats a non-Nothing
  ''' value as an external edit still in progress.
  ''' </summary>
  Private EditorProc As Process

  ''' <summary>
  ''' Temp file path handed to the external editor; written by btnEditISE_Click, then read, deleted
  ''' and cleared by EditorExited.
  ''' </summary>
  Private editorFile As String
  ''' <summary>
  ''' Resolves the .ps1 Edit verb through HKEY_CLASSES_ROOT: the .ps1 default value names the file
  ''' class, and that class's Shell\Edit\Command default value is the command line. It then starts
  ''' that command with %1 replaced by fileToOpen, returning the process, or Nothing with ErrorText
  ''' set at the first missing or unusable step.
  ''' </summary>
  Private Shared Function OpenISE(ByVal fileToOpen As String, ByRef ErrorText As String) As Process
    If String.IsNullOrEmpty(ISEPath) Then
      Using rk = Registry.ClassesRoot
        Dim extensionKey = rk.OpenSubKey(".ps1")
        If extensionKey Is Nothing Then
          ErrorText = "Unable to find a powershell script editor.  No application is registered for *.ps1 file types."
          Return Nothing
        End If
        Using extensionKey
          Dim fileClass = extensionKey.GetValue("")
          If String.IsNullOrEmpty(fileClass) Then
            ErrorText = "Unable to find a powershell script editor.  No application is registered correctly for *.ps1 file types."
            Return Nothing
          End If
          Dim classKey = rk.OpenSubKey(fileClass)
          If classKey Is Nothing Then
            ErrorText = "Unable to find powershell script editor.  No application is registered correctly for " & fileClass & "."
            Return Nothing
          End If
          Using classKey
            Dim editCommandKey = classKey.OpenSubKey("Shell\Edit\Command")
            If editCommandKey Is Nothing Then
              ErrorText = "Unable to find a powershell script editor.  No application is registered for the 'Edit' verb for *.ps1 files."
              Return Nothing
            End If
            ISEPath = editCommandKey.GetValue("")
            If String.IsNullOrEmpty(ISEPath) Then
              ErrorText = "Unable to find a powershell script editor.  No application is registered correctly for the 'Edit' verb for *.ps1 files."
              Return Nothing
            End If
            ' The command must contain the %1 placeholder, since that is where the file path is
            ' substituted.
            If Not ISEPath.Contains("%1") Then
              ErrorText = "Unable to find a suitable powershell script editor.  No application is registered to open a specific file for the 'Edit' verb for *.ps1 files."
              Return Nothing
            End If
          End Using
        End Using
      End Using
    End If

    ' Splits the command into executable and arguments; the pattern is not anchored, so a leading
    ' quote is skipped. For "C:\Tools\ed.exe" "%1", file is C:\Tools\ed.exe, the lazy .+? takes
    ' the closing quote up to the first space, and args is "%1" with its quotes, which then wraps
    ' the temp path.
    Dim m = Regex.Match(ISEPath, "(?<file>[a-z\\][\\:].+(?=\.exe)\.exe).+?(?= ) *(?<args>.+)", RegexOptions.IgnoreCase)
    If Not m.Success Then
      ErrorText = "Unable to open the editor.  The syntax of the configured application association is invalid: " & ISEPath
      Return Nothing
    End If
    Return Process.Start(m.Groups("file").Value, m.Groups("args").Value.Replace("%1", fileToOpen))
  End Function

  ''' <summary>
  ''' Toggles the variables panel between its minimum and maximum widths and swaps the button's
  ''' glyph caption to match; BringToFront puts the widened panel on top of neighbouring controls.
  ''' </summary>
  Private Sub btnShowMore_Click(sender As Object, e As EventArgs) Handles btnShowMore.Click
    grpVariables.BringToFront
    If grpVariables.Width < grpVariables.MaximumSize.Width Then
      grpVariables.Width = grpVariables.MaximumSize.Width
      btnShowMore.Values.Text = "ÚÚÚ"
    Else
      grpVariables.Width = grpVariables.MinimumSize.Width
      btnShowMore.Values.Text = "ÙÙÙ"
    End If
  End Sub

  ''' <summary>
  ''' Process.Exited can be raised off the UI thread, so this re-enters itself on the UI thread
  ''' through BeginInvoke before touching controls. Reading the file back sets txtScript.Text, which
  ''' marks the script as changed. If the dialog is no longer visible, as after Cancel, the file is
  ''' neither read nor deleted.
  ''' </summary>
  Private Sub EditorExited(sender As Object, args As EventArgs)
    If Me.InvokeRequired Then
      Me.BeginInvoke(New Action(Sub() EditorExited(Nothing, Nothing)))
      Return
    End If
    RemoveHandler EditorProc.Exited, AddressOf EditorExited
    EditorProc = Nothing
    If Me.Visible Then
      txtScript.Text = File.ReadAllText(editorFile)
      ' A failed delete is ignored because the text has already been captured.
      Try
        File.Delete(editorFile)
      Catch ex As Exception

      End Try
      editorFile = ""
      txtScript.Enabled = True
      btnApply.Enabled = True
      btnOk.Enabled = True
      btnEditISE.Enabled = True
    End If
  End Sub
  ''' <summary>
  ''' Writes the current editor text to a temp file ending in .ps1 and opens it with OpenISE. It
  ''' then disables the text, OK, Apply and this button until EditorExited re-enables them; if the
  ''' launch fails, the error is shown and nothing is disabled.
  ''' </summary>
  Private Sub btnEditISE_Click(sender As Object, e As EventArgs) Handles btnEditISE.Click
    If Not ISEPromptShown Then
      KryptonMessageBox.Show(Me, "The script will be transferred to the PowerShell editor application.  When the editor is closed, the changes will be captured and returned here.  This window will be blocked until the editor is closed.", "Open in Editor", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      ISEPromptShown = True
    End If


    editorFile = Path.GetTempFileName() & ".ps1"
    File.WriteAllText(editorFile, txtScript.Text)


    Dim errorText As String = ""
    EditorProc = OpenISE(editorFile, errorText)
    If EditorProc Is Nothing Then
      KryptonMessageBox.Show(Me, errorText, "Error opening editor", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return
    End If
    ' The handler is attached before EnableRaisingEvents is set, so Exited has a subscriber as
    ' soon as events are enabled.
    AddHandler EditorProc.Exited, AddressOf EditorExited
    EditorProc.EnableRaisingEvents = True

    btnEditISE.Enabled = False
    btnApply.Enabled = False
    btnOk.Enabled = False
    txtScript.Enabled = False
  End Sub

  ''' <summary>
  ''' Cancelling during an external edit needs confirmation. Hiding before Close makes Me.Visible
  ''' False, so a later EditorExited leaves the text alone.
  ''' </summary>
  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    If EditorProc IsNot Nothing Then
      Dim btn = KryptonMessageBox.Show(Me, "The current script is still being edited in the external edtior. " & vbCrLf &
                               "Cancelling now will cause changes made externally to be lost. " & vbCrLf & vbCrLf &
                               "Really Cancel?", "Confirm Cancel", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      If btn = DialogResult.No Then
        Exit Sub
      End If
    End If
    Me.DialogResult = DialogResult.Cancel
    Me.Hide()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Reparses only when the text changed after loading. A disabled script first prompts to enable
  ''' it, and Cancel there aborts closing; then the text after the marker becomes EventScript.
  ''' Enabled state and access level are copied back whether or not the text changed.
  ''' </summary>
  Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
    If _scriptChanged Then
      If Not chkScriptEnabled.Checked Then
        Dim btn As DialogResult = KryptonMessageBox.Show(Me.FindForm, "The script has been modified but is still marked as disabled. " & vbCrLf &
                                                         "Do you want to enable the script before exiting?", "Enable Script?",
                                                         MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If btn = DialogResult.Yes Then
          chkScriptEnabled.Checked = True
          _scriptEvent.EventEnabled = True
        ElseIf btn = DialogResult.Cancel Then
          Exit Sub
        End If
      End If

      Dim reader As New StringReader(txtScript.Text)
      Dim str As String = reader.ReadLine()
      Dim keeping As Boolean
      Dim breakFound As Boolean
      Dim sb As New StringBuilder

      While str IsNot Nothing
        ' Each pass reads the next line before deciding whether to keep it, so the marker line
        ' itself is never kept. Keeping starts at the first non-empty line after the marker,
        ' dropping blank lines in between; from then on every line is kept, blank ones included.
        ' The final read returns Nothing, which still appends a line break.
        If str.IndexOf("Description Break: Do not remove") >= 0 Then breakFound = True
        str = reader.ReadLine
        If breakFound AndAlso Not keeping AndAlso Not String.IsNullOrEmpty(str) Then keeping = True
        If keeping Then sb.AppendLine(str)
      End While
      ' With no marker, the whole text, header included, is saved as the script.
      If Not breakFound Then
        _scriptEvent.EventScript = txtScript.Text
      Else
        _scriptEvent.EventScript = sb.ToString
      End If
    End If
    _scriptEvent.EventEnabled = chkScriptEnabled.Checked
    _scriptEvent.MinimumScriptLevel = CType(cboAccessLevel.SelectedItem, ScriptingLevels)
    Me.DialogResult = DialogResult.OK
    Me.Hide()
    Me.Close()
  End Sub

  ''' <summary>
  ''' Same save as OK, but the dialog stays open and _scriptChanged is not reset. Unlike OK, it
  ''' keeps every line after the marker, including leading blank lines, and does not prompt about
  ''' the disabled state.
  ''' </summary>
  Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
    If _scriptChanged Then
      Dim reader As New StringReader(txtScript.Text)
      Dim str As String = reader.ReadLine()
      Dim breakFound As Boolean

      Dim sb As New StringBuilder
      While str IsNot Nothing
        If str.IndexOf("Description Break: Do not remove") >= 0 Then breakFound = True

        str = reader.ReadLine
        If breakFound Then sb.AppendLine(str)
      End While
      If Not breakFound Then
        _scriptEvent.EventScript = txtScript.Text
      Else
        _scriptEvent.EventScript = sb.ToString
      End If
    End If
    _scriptEvent.EventEnabled = chkScriptEnabled.Checked
    _scriptEvent.MinimumScriptLevel = CType(cboAccessLevel.SelectedItem, ScriptingLevels)
  End Sub

  ''' <summary>
  ''' Registers the PowerShell syntax definitions with the editor's shared highlighting manager
  ''' before selecting that mode. It also collapses the variables panel whenever the mouse is
  ''' released in the text area.
  ''' </summary>
  Sub New()


    InitializeComponent()
    HighlightingManager.Manager.AddSyntaxModeFileProvider(New PowershellSyntax)
    txtScript.SetHighlighting("PowerShell")
    AddHandler txtScript.ActiveTextAreaControl.TextArea.MouseUp, Sub(s, e)
                                                                   grpVariables.Width = grpVariables.MinimumSize.Width
                                                                   btnShowMore.Values.Text = "ÙÙÙ"
                                                                 End Sub

    ' A fixed list of three levels; ShowEditor's SelectedItem assignment picks one of these
    ' values.
    cboAccessLevel.DataSource = {ScriptingLevels.Normal, ScriptingLevels.LowAccess, ScriptingLevels.HighAccess}


  End Sub


  Private _scriptChanged As Boolean
  ''' <summary>
  ''' Text offset just after the mock-up comment line, recorded each time the header is built.
  ''' </summary>
  Private _descriptionBreak As Integer
  Private _originalScript As String
  Private _scriptEvent As ScriptEvent
  ''' <summary>
  ''' Opened or created when the form is constructed; holds the saved window bounds and state.
  ''' </summary>
  Private _rk As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & Application.CompanyName & "\" & Application.ProductName & "\ScriptEditor")
  ''' <summary>
  ''' True from construction until frmScriptEditor_Load ends, so handlers ignore ShowEditor's setup
  ''' of the text and combo and the bounds restored in Load.
  ''' </summary>
  Private _loading As Boolean = True
  Private Sub listVariables_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvVariables.SelectedIndexChanged
    If _loading Then Exit Sub
    If lvVariables.SelectedIndices.Count = 0 OrElse lvVariables.SelectedIndices(0) < 0 Then Exit Sub
    ' Shows the raw variable name from the second column, then the description stored in Tag.
    txtDescription.Text = lvVariables.SelectedItems(0).SubItems(1).Text & vbCrLf & vbCrLf & lvVariables.SelectedItems(0).Tag
  End Sub

  Private Sub txtScript_GotFocus(sender As Object, e As EventArgs) Handles txtScript.GotFocus
    If _loading Then Exit Sub
    grpVariables.Width = grpVariables.MinimumSize.Width
    btnShowMore.Values.Text = "ÙÙÙ"

  End Sub

  Private Sub txtScript_MouseClick(sender As Object, e As MouseEventArgs) Handles txtScript.MouseClick
    If _loading Then Exit Sub
    grpVariables.Width = grpVariables.MinimumSize.Width
    btnShowMore.Values.Text = "ÙÙÙ"
  End Sub

  ''' <summary>
  ''' Any edit after loading marks the script for saving, including text replaced by reload, file
  ''' open or the external editor.
  ''' </summary>
  Private Sub txtScript_TextChanged(sender As Object, e As EventArgs) Handles txtScript.TextChanged
    If _loading Then Exit Sub
    _scriptChanged = True
  End Sub

  Private Sub btnSelectAllText_Click(sender As Object, e As EventArgs) Handles btnSelectAllText.Click
    txtScript.ActiveTextAreaControl.TextArea.ClipboardHandler.SelectAll(Nothing, Nothing)
  End Sub

  Private Sub optRunsBeforeEvent_CheckedChanged(sender As Object, e As EventArgs)

  End Sub

  ''' <summary>
  ''' Restores the text as built when the window opened, or as last rebuilt by an access-level
  ''' change.
  ''' </summary>
  Private Sub btnReloadScript_Click(sender As Object, e As EventArgs) Handles btnReloadScript.Click
    Dim btn As DialogResult = KryptonMessageBox.Show(Me, "Clicking YES will replace all the script's text with the previously loaded data from when this window was first opened.",
                         "Reload the script?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    If btn = DialogResult.No Then Exit Sub

    txtScript.Text = _originalScript

  End Sub

  ''' <summary>
  ''' Replaces the whole editor text, header and marker included, with the chosen file; if that file
  ''' lacks the marker, OK and Apply save it whole.
  ''' </summary>
  Private Sub btnBrowseOpen_Click(sender As Object, e As EventArgs) Handles btnBrowseOpen.Click
    Dim ofd As New OpenFileDialog

    ofd.Title = "Select a powershell script file"
    ofd.AddExtension = True
    ofd.AutoUpgradeEnabled = True
    ofd.CheckFileExists = True
    ofd.CheckPathExists = True
    ofd.DefaultExt = ".ps1"
    ofd.DereferenceLinks = True
    ofd.Filter = "Powershell Script Files (*.ps1)|*.ps1|All files (*.*)|*.*"
    ofd.FilterIndex = 0
    ofd.Multiselect = False
    If ofd.ShowDialog(Me) = DialogResult.OK Then
      Dim btn As DialogResult = KryptonMessageBox.Show(Me, "This will replace the current script text in the editor.  Is this ok?",
                           "Replace script text?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
      If btn = DialogResult.No Then Exit Sub

      txtScript.Text = File.ReadAllText(ofd.FileName)
    End If
    ofd.Dispose()
    ofd = Nothing

  End Sub

  ''' <summary>
  ''' Saves the full editor text, header included, and shows write failures in a message box instead
  ''' of throwing.
  ''' </summary>
  Private Sub btnSaveScriptAs_Click(sender As Object, e As EventArgs) Handles btnSaveScriptAs.Click
    Dim svf As New SaveFileDialog

    svf.Title = "Save script"
    svf.AddExtension = True
    svf.AutoUpgradeEnabled = True
    svf.CheckFileExists = False
    svf.CheckPathExists = True
    svf.DefaultExt = ".ps1"
    svf.DereferenceLinks = True
    svf.Filter = "Powershell script Files (*.ps1)|*.ps1|All files (*.*)|*.*"
    svf.FilterIndex = 0

    If svf.ShowDialog(Me) = DialogResult.OK Then
      Try
        File.WriteAllText(svf.FileName, txtScript.Text)
      Catch ex As Exception
        KryptonMessageBox.Show(Me, ex.Message, "Error during save.", MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try
    End If

    svf.Dispose()
    svf = Nothing


  End Sub

  ''' <summary>
  ''' Restores the saved window state and bounds, defaulting to the current position and the minimum
  ''' size. _loading stays True throughout, so the size and location handlers do not write the
  ''' values back while they are being restored.
  ''' </summary>
  Private Sub frmScriptEditor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    _loading = True

    Me.WindowState = CInt(_rk.GetValue("EditorWS", 0))
    Me.Left = CInt(_rk.GetValue("EditorL", Me.Left))
    Me.Top = CInt(_rk.GetValue("EditorT", Me.Top))
    Me.Width = CInt(_rk.GetValue("EditorW", Me.MinimumSize.Width))
    Me.Height = CInt(_rk.GetValue("EditorH", Me.MinimumSize.Height))
    _loading = False
  End Sub

  ''' <summary>
  ''' Writes all five values on every move or resize once loading has finished.
  ''' </summary>
  Private Sub frmScriptEditor_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged, MyBase.LocationChanged
    If _loading Then Exit Sub

    _rk.SetValue("EditorL", Me.Left)
    _rk.SetValue("EditorT", Me.Top)
    _rk.SetValue("EditorW", Me.Width)
    _rk.SetValue("EditorH", Me.Height)
    _rk.SetValue("EditorWS", CInt(Me.WindowState))
  End Sub

  ''' <summary>
  ''' Rebuilds the header for the newly selected access level. Pending edits are first saved through
  ''' btnApply, because the rebuilt text is taken from EventScript; Cancel skips both the save and
  ''' the rebuild.
  ''' </summary>
  Private Sub cboAccessLevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAccessLevel.SelectedIndexChanged
    If _loading Then Exit Sub
    If _scriptChanged Then
      Dim btn As DialogResult = KryptonMessageBox.Show(Me, "Changing the script access level will save the current changes to the script.  Click OK to save and continue.", "Confirm Changes", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
      If btn = DialogResult.Cancel Then Exit Sub
      btnApply.PerformClick()
    End If

    With Me
    Dim reader As New StringReader(_scriptEvent.EventDescription)
    Dim str As String = reader.ReadLine()
    Dim sb As New StringBuilder

    While str IsNot Nothing
      If Not str.StartsWith("# ") Then
        sb.AppendLine($"# {str}")
      Else
        sb.AppendLine(str)
      End If
      str = reader.ReadLine
    End While
    sb.AppendLine()
    sb.AppendLine("# The following variables will exist when the script executes:")
    sb.AppendLine()

    .lvVariables.Items.Clear()

    For Each var In _scriptEvent.AppVariables.OrderBy(Function(x) x.AccessLevel)
        Dim varName As String = var.Name
        If Not varName.StartsWith("$") Then varName = "$" & varName
        ' Availability here is judged against the combo's current selection, not the event's
        ' stored level.
        If var.AccessLevel <= CType(cboAccessLevel.SelectedItem, ScriptingLevels) Then
          If Not String.IsNullOrEmpty(var.VariableType) Then
            Dim vn As String = $"[{var.VariableType}]{varName}"
            sb.AppendLine(vn & "  #### " & var.Description.Replace(vbCrLf, vbCrLf & Space(vn.Length + 2) & "#"))
          Else
            sb.AppendLine(varName & "  #### " & var.Description.Replace(vbCrLf, vbCrLf & Space(varName.Length + 2) & "#"))
          End If
          sb.AppendLine
        End If

        Dim lvi = .lvVariables.Items.Add(varName)
        lvi.SubItems.Add(var.Name)
        lvi.SubItems(0).Text = var.AccessLevel.ToString
        lvi.Tag = var.Description
        If var.AccessLevel > CType(cboAccessLevel.SelectedItem, ScriptingLevels) Then
          .grpVariables.ValuesSecondary.Description = "variables in red are not available"
          lvi.ForeColor = Color.Red
          lvi.Font = New Font(lvi.Font, FontStyle.Italic)
          lvi.ToolTipText = $"Variable not available.  Requires script access level of {var.AccessLevel.ToString} or higher."
        End If
      Next

    sb.AppendLine()
    sb.AppendLine("# The variables above can be mocked up here for testing. Script code between here and the 'Description Break:' are discarded on save.")
      ._descriptionBreak = sb.Length
    sb.AppendLine()
    sb.AppendLine()
    sb.AppendLine("# ----- Description Break: Do not remove. Add custom comments below here.  Text above this line is removed on save   -----")
    ' Unlike ShowEditor, no blank lines separate the marker from the script; OK drops such lines
    ' anyway, while Apply keeps them.
    sb.AppendLine(_scriptEvent.EventScript)
    .txtScript.Text = sb.ToString
      ' Must follow the Text assignment, whose TextChanged handler has just set _scriptChanged to
      ' True.
      ._scriptChanged = False
      ._originalScript = sb.ToString

    End With

  End Sub


End Class
