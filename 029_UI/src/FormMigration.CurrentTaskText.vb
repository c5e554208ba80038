' Logs each status message with a timestamp to a file beside the application, then shows it in the
' current-task label on the UI thread.
Option Strict Off
Option Explicit On 
Imports Infragistics.Win.UltraWinGrid
Imports Modioti
Imports System.IO

Partial Public Class FormMigration
    Inherits System.Windows.Forms.Form

    Private WriteOnly Property lblCurrentTask_Text() As String
        Set(value As String)
            ' The "s" format gives a sortable timestamp, and the file is appended before the label
            ' changes.
            File.AppendAllText(My.Application.Info.DirectoryPath & "\ConnectionTestResults.txt", Now.ToString("s") & " :: " & vbTab & value & vbCrLf & vbCrLf)
            If Me.InvokeRequired Then
                Me.Invoke(DirectCast(Sub() Me.lblcurrentTask.Text = value, _
                    MethodInvoker))
            Else
                Me.lblcurrentTask.Text = value
                ' Refresh repaints at once, so the text appears even while the UI thread stays
                ' busy.
                Me.lblcurrentTask.Refresh()
            End If
        End Set
    End Property

End Class
