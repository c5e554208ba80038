' FrmNewEmailAddress: asks for one address for the notification e-mail list.
Public Class FrmNewEmailAddress
    Inherits SimpleDialog
    Private ReadOnly txtAddress As TextBox = AddRow("E-mail address", New TextBox)

    Public Sub New()
        MyBase.New("Add e-mail address")
    End Sub

    Public ReadOnly Property EmailAddress As String
        Get
            ' Trimming stops spaces around the address from failing validation and keeps them out
            ' of the returned value.
            Return txtAddress.Text.Trim
        End Get
    End Property

    Protected Overrides Function Accept() As Boolean
        Try
            Return New Net.Mail.MailAddress(EmailAddress).Address = EmailAddress
        Catch ex As FormatException
        Catch ex As ArgumentException
        End Try
        ' Either parse exception reaches this point. Returning False keeps the dialog open,
        ' because SimpleDialog sets DialogResult only when Accept returns True.
        MsgBox("Enter a valid e-mail address.", MsgBoxStyle.Exclamation, Text)
        Return False
    End Function
End Class
