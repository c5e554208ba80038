Imports System.IO
Imports System.Text

Public Class frmEndpointEditor


    ''' <summary>
    ''' Byte offset just past the marker, set on a successful reload and used by Apply as the write
    ''' position.
    ''' </summary>
    Private endpointPos As Integer
    ''' <summary>
    ''' Trimmed URL from the last reload; the text box is compared with it to decide whether there
    ''' are unsaved edits.
    ''' </summary>
    Private urlFromFile As String

    ''' <summary>
    ''' Finds the Profile Manager application executable.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        Dim fileDialog As OpenFileDialog = New OpenFileDialog

        ' configure the App find dialog / file dialog.
        fileDialog.Title = "Select Profile Manager.exe"
        fileDialog.AddExtension = True
        fileDialog.AutoUpgradeEnabled = True
        fileDialog.CheckFileExists = True
        fileDialog.CheckPathExists = True
        fileDialog.DefaultExt = ".exe"
        fileDialog.DereferenceLinks = True
        fileDialog.Filter = "Profile Manager Application|*.exe"
        fileDialog.FilterIndex = 0
        fileDialog.Multiselect = False


        ' Show the dialog and wait for an OK response
        If fileDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' load the URL from the selected file.
            ' we will load the exe, search for the marker, which is then
            ' followed by the textual URL (1024 or less).
            Try
                txtProfileManagerExe.Text = fileDialog.FileName
                btnReload.Enabled = True
                ' PerformClick runs the reload handler at once; that handler reports its own read
                ' errors.
                btnReload.PerformClick()
            Catch ex As Exception
                MsgBox("Unable to open the file.  It may be in use, the configuration app " & vbNewLine & _
                       "is not running elevated, or your permissions to the file mail be insufficient.", MsgBoxStyle.OkCancel, "Open Failed!")
            End Try
        End If
        ' Housekeeping
        fileDialog.Dispose()
        fileDialog = Nothing

    End Sub

    ''' <summary>
    ''' Reloads the Profile Manager application and searches for the marker
    ''' that precedes the endpoint.  Once found, the next 2048 bytes
    ''' are decoded, trimmed, and displayed.
    ''' </summary>
    Private Sub btnReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReload.Click
        Try

            Dim raw() As Byte = File.ReadAllBytes(txtProfileManagerExe.Text)
            ' The string index of the marker is used as a byte offset: Latin-1 maps each byte to one char.
            Dim s As String = Encoding.GetEncoding(28591).GetString(raw)

            ' IndexOf returns -1 when the marker is absent, which the check below treats as a wrong
            ' file.
            Dim tempPos As Integer = s.IndexOf("//////////-//////////-//////////")
            If tempPos > 0 Then
                tempPos += "//////////-//////////-//////////".Length
            End If

            If tempPos = -1 Then
                MsgBox("The selected file is either not the correct version of the" & _
                       " profile manager application or is not the correct file.", _
                       MsgBoxStyle.OkOnly, "Incorrect file")
                txtProfileManagerExe.Clear()
                txtURL.Clear()
                btnReload.Enabled = False
                btnApply.Enabled = False
                txtURL.Enabled = False
                Return
            Else
                endpointPos = tempPos
                ' Throws if fewer than 2048 bytes follow the marker; Trim drops the space padding
                ' Apply writes.
                s = Encoding.UTF8.GetString(raw, tempPos, 2048)
                Dim url As String = s.Trim()
                ' Must be set before txtURL.Text so the TextChanged it raises sees a match and does
                ' not mark the label.
                urlFromFile = url
                txtURL.Text = url
                btnApply.Enabled = False
                btnReload.Enabled = False
            End If
        Catch ex As Exception
            MsgBox("Unable to open the file.  It may be in use, the configuration app " & vbNewLine & _
                   "is not running elevated, or your permissions to the file mail be insufficient." & vbNewLine & ex.Message, _
                   MsgBoxStyle.OkOnly, "Open Failed!")
        End Try
    End Sub

    ''' <summary>
    ''' When the url has changed to something different than the url previously
    ''' encoded into the app, then add the '*' to the label
    ''' </summary>
    Private Sub txtURL_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtURL.TextChanged

        ' only enable the txtURL after the Profile manager path is selected.
        txtURL.Enabled = (txtProfileManagerExe.TextLength <> 0)

        ' Case is ignored, so an edit that only changes letter case does not count as a change.
        If txtURL.Text.Equals(urlFromFile, StringComparison.OrdinalIgnoreCase) Then
            lblURL.Text = lblURL.Text.Replace("* ", "")
            btnApply.Enabled = False
            btnReload.Enabled = False
        Else
            If Not lblURL.Text.StartsWith("*") Then
                lblURL.Text = "* " + lblURL.Text
            End If
            btnApply.Enabled = True
            btnReload.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' If the close button is clicked, and the current URL has changes 
    ''' which are not saved, then ask if the user really wants to close.
    ''' If not the URL has changed, or the message is answered in the affirmative,
    ''' then the Form is closed.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' The "* " label prefix is the only record of unsaved edits.
        If lblURL.Text.StartsWith("*") Then
            Dim answer As MsgBoxResult
            answer = MsgBox("The URL value has not been saved into the application.  Continue without saving?", MsgBoxStyle.YesNo, "Close without saving?")
            If answer = MsgBoxResult.No Then
                Return
            ElseIf answer = MsgBoxResult.Yes Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Save the entered, and changed, URL into the application executable file.
    ''' </summary>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        Try
            ' FileShare.None fails while the executable is running or open elsewhere; the Catch
            ' reports it.
            Using exeStream As FileStream = New FileStream(txtProfileManagerExe.Text, FileMode.Open, FileAccess.ReadWrite, FileShare.None, 4096)
                exeStream.Position = endpointPos
                Dim dataBlock() As Byte = Encoding.Default.GetBytes(Space(2048))
                ' The text is padded to 1024 chars before encoding, e.g. a 30-char ASCII URL gives
                ' 30 bytes plus 994 spaces; MaxLength 1024 keeps the Space count from going
                ' negative.
                Dim newURL() As Byte = Encoding.UTF8.GetBytes(txtURL.Text + Space(1024 - txtURL.Text.Length))
                Array.Copy(newURL, 0, dataBlock, 0, newURL.Length)
                ' Always writes exactly 2048 bytes, so the file length is unchanged.
                exeStream.Write(dataBlock, 0, dataBlock.Length)
                exeStream.Flush()
            End Using

            lblURL.Text = lblURL.Text.Replace("* ", "")
            btnApply.Enabled = False
            btnReload.Enabled = False
        Catch ex As Exception
            MsgBox("Unable to save changes to the application.  It may be in use or the configuration application does not have sufficient rights to edit the file. " + vbCrLf + ex.Message,
                   MsgBoxStyle.OkOnly, "Save failed!")
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
