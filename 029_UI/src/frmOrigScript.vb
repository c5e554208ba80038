' Shows one window per script event with its event type, engine, file, parameters and two flags,
' and copies them to the clipboard as key=value lines. A shared dictionary keyed by event name
' tracks open windows, so ShowForm reuses a window that is already open. Closing by OK or by the
' close box removes the entry, so a later call builds a fresh window.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text

Public Class frmOrigScript

    Public Shared LastWindowLocation As Point

    ''' <summary>
    ''' Keys ignore case, so "Startup" and "startup" share one window.
    ''' </summary>
    Public Shared ShowingWindows As New Dictionary(Of String, Form)(StringComparer.OrdinalIgnoreCase)

    Public Shared Sub ShowForm(owner As Form, eventName As String, engine As String, file As String, parameters As String, EnabledForRun As Boolean, WaitForComplete As Boolean)
        ' An open window is restored if minimized and raised rather than duplicated.
        If ShowingWindows.ContainsKey(eventName) Then

            If ShowingWindows(eventName).WindowState = FormWindowState.Minimized Then
                ShowingWindows(eventName).WindowState = FormWindowState.Normal
            End If

            ShowingWindows(eventName).Visible = True
            ShowingWindows(eventName).BringToFront()

            Return
        End If

        Dim win As New frmOrigScript
        win.txtScriptEventType.Text = eventName
        win.txtScriptEngine.Text = engine
        win.txtScriptFile.Text = file
        win.txtScriptParameters.Text = parameters
        win.chkWaitForScriptToComplete.Checked = WaitForComplete
        win.chkEnabledForRun.Checked = EnabledForRun
        win.Show(owner)

        ' The key equals txtScriptEventType's text, which the closing handlers use to remove the
        ' entry.
        ShowingWindows(eventName) = win
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        Dim sb As New StringBuilder
        sb.AppendLine("EventType=" & txtScriptEventType.Text)
        ' A Boolean concatenates as "True" or "False".
        sb.AppendLine("EnabledForRun=" & chkEnabledForRun.Checked)
        sb.AppendLine("ScriptEngine=" & txtScriptEngine.Text)
        sb.AppendLine("ScriptFile=" & txtScriptFile.Text)
        sb.AppendLine("ScriptParameters=" & txtScriptParameters.Text)
        sb.AppendLine("WaitForComplete=" & chkWaitForScriptToComplete.Checked)

        Clipboard.SetText(sb.ToString, TextDataFormat.UnicodeText)
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
        Me.Dispose()
        ' Close has already raised FormClosing, which normally removed the entry, so this check
        ' usually finds nothing.
        If ShowingWindows.ContainsKey(txtScriptEventType.Text) Then
            ShowingWindows.Remove(txtScriptEventType.Text)
        End If
    End Sub

    Private Sub frmOrigScript_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If ShowingWindows.ContainsKey(txtScriptEventType.Text) Then
            ShowingWindows.Remove(txtScriptEventType.Text)
        End If
    End Sub

End Class
