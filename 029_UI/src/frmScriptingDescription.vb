''' <summary>
''' Fills the description box with rich text from resources when opened.
''' </summary>
Public Class frmScriptingDescription

    Private Sub frmScriptingDescription_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtDescription.Rtf = My.Resources.MigratorScriptingDetail
    End Sub
End Class
