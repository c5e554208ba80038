' Each assignment appends a timestamped line to a text file in the application folder, then shows
' the text on the label, switching to the UI thread when needed.
Imports System.IO

Partial Public Class FormMigrationLight
  Inherits System.Windows.Forms.Form

  Private WriteOnly Property lblCurrentTask_Text As String
    Set(value As String)
      File.AppendAllText(My.Application.Info.DirectoryPath & "\ConnectionTestResults.txt", Now.ToString("s") & " :: " & vbTab & value & ControlChars.CrLf & ControlChars.CrLf)
      If Me.InvokeRequired Then
        ' Invoke blocks the calling thread until the UI thread has set the label.
        Me.Invoke(New MethodInvoker(Sub() lblcurrentTask.Text = value))
      Else
        lblcurrentTask.Text = value
      End If
    End Set
  End Property

End Class
