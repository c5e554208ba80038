' FrmAssocExternalCredentials: the domain controller and account of the forest that holds the associated external accounts.
Imports Ellerix.TORRADORCommon.DomainObjects

Public Class FrmAssocExternalCredentials
    Inherits SimpleDialog
    Private ReadOnly txtServer As TextBox = AddRow("Domain controller", New TextBox)
    ''' <summary>
    ''' Defaults to 389, the standard LDAP port. The text is passed to the controller as typed,
    ''' apart from trimming.
    ''' </summary>
    Private ReadOnly txtPort As TextBox = AddRow("Port", New TextBox With {.Text = "389"})
    Private ReadOnly txtDomain As TextBox = AddRow("Domain", New TextBox)
    Private ReadOnly txtUser As TextBox = AddRow("User name", New TextBox)
    Private ReadOnly txtPassword As TextBox = AddRow("Password", New TextBox With {.UseSystemPasswordChar = True})
    Public Property MigrationPackage As MigrationPackage

    Public Sub New()
        MyBase.New("Associated external account credentials")
    End Sub

    Public Property Dc As EllerixDomainController
        Get
            ' Each read builds a new controller from the current fields. Every field except the
            ' password is trimmed.
            Return New EllerixDomainController(txtServer.Text.Trim, txtPort.Text.Trim, txtUser.Text.Trim, txtDomain.Text.Trim, txtPassword.Text, False, False, False)
        End Get
        Set(value As EllerixDomainController)
            ' A Nothing value throws here, because its members are read directly.
            txtServer.Text = value.DomainControllerName : txtPort.Text = value.LdapPort : txtDomain.Text = value.Domain
            txtUser.Text = value.UserName : txtPassword.Text = value.Password
        End Set
    End Property

    Protected Overrides Function Accept() As Boolean
        ' The same trimmed values as the Dc getter are tested, so a True result here means Dc
        ' reflects the connection that worked. On failure the message is shown and False is
        ' returned.
        If EllerixDomainController.IsAdBasedLdapServer(txtServer.Text.Trim, txtPort.Text.Trim, txtUser.Text.Trim, txtDomain.Text.Trim, txtPassword.Text) Then Return True
        MsgBox("Could not connect to the directory on " & txtServer.Text & " with these credentials.", MsgBoxStyle.Exclamation, Text)
        Return False
    End Function
End Class
