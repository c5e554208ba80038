' frmCreds: asks for an account (DOMAIN\user or user@domain) and password, e.g. to change the script access level.
Public Class frmCreds
    Inherits SimpleDialog
    ''' <summary>
    ''' The label text is the row caption; txtUser and txtPassword are read back by GetCredential
    ''' and Accept after the dialog closes.
    ''' </summary>
    Private ReadOnly txtUser As TextBox = AddRow("Account", New TextBox)
    Private ReadOnly txtPassword As TextBox = AddRow("Password", New TextBox With {.UseSystemPasswordChar = True})

    Public Sub New()
        MyBase.New("Credentials")
    End Sub

    ''' <summary>
    ''' Returns Nothing unless the dialog ends with OK, so callers must check for Nothing. The
    ''' account is trimmed and the password is passed exactly as typed.
    ''' </summary>
    Public Shared Function GetCredential(owner As IWin32Window, userName As String) As Net.NetworkCredential
        Using f As New frmCreds
            f.txtUser.Text = userName
            If f.ShowDialog(owner) <> DialogResult.OK Then Return Nothing
            Return New Net.NetworkCredential(f.txtUser.Text.Trim, f.txtPassword.Text)
        End Using
    End Function

    Protected Overrides Function Accept() As Boolean
        ' Only the account is trimmed, so a password made only of spaces passes this check.
        If txtUser.Text.Trim <> "" AndAlso txtPassword.Text <> "" Then Return True
        MsgBox("Enter the account and its password.", MsgBoxStyle.Exclamation, Text)
        Return False
    End Function
End Class
