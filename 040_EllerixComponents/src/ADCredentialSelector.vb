' ADCredentialSelector: server (DC), port, account (DOMAIN\user or UPN) and password, with picking from and saving to the credential cache.
Imports System.ComponentModel
Imports System.Net
Imports ComponentFactory.Krypton.Toolkit

Public Class ADCredentialSelector
    Inherits UserControl
    Public ReadOnly grpMain As New KryptonGroupBox With {.Dock = DockStyle.Fill}
    ''' <summary>
    ''' Two columns, labels on the left and inputs on the right; row 5 holds the buttons.
    ''' </summary>
    Private ReadOnly _table As New TableLayoutPanel With {.ColumnCount = 2, .RowCount = 6, .AutoSize = True}
    Private ReadOnly lblUse As New Label With {.AutoSize = True}
    Private ReadOnly lblServer As New Label With {.Text = "Server", .AutoSize = True}
    Private ReadOnly txtServer As New TextBox With {.Width = 220}
    Private ReadOnly txtPort As New TextBox With {.Width = 60}
    Private ReadOnly txtAccount As New TextBox With {.Width = 220}
    Private ReadOnly txtPassword As New TextBox With {.Width = 220, .UseSystemPasswordChar = True}
    Private ReadOnly btnSelect As New Button With {.Text = "Select cached...", .AutoSize = True}
    Private ReadOnly btnSave As New Button With {.Text = "Save to cache", .AutoSize = True}
    Private ReadOnly _tips As New ToolTip
    Private _centerControls As Boolean

    Public Event UserDataChanged(Sender As Object)
    Public Event CredentialsSelectedFromCache(serverName As String, cred As NetworkCredential, ByRef cancel As Boolean)

    Public Sub New()
        ' Row 0 is the usage text spanning both columns.
        _table.Controls.Add(lblUse, 0, 0) : _table.SetColumnSpan(lblUse, 2)
        _table.Controls.Add(lblServer, 0, 1) : _table.Controls.Add(txtServer, 1, 1)
        _table.Controls.Add(New Label With {.Text = "Port", .AutoSize = True}, 0, 2) : _table.Controls.Add(txtPort, 1, 2)
        _table.Controls.Add(New Label With {.Text = "Account", .AutoSize = True}, 0, 3) : _table.Controls.Add(txtAccount, 1, 3)
        _table.Controls.Add(New Label With {.Text = "Password", .AutoSize = True}, 0, 4) : _table.Controls.Add(txtPassword, 1, 4)
        Dim buttons As New FlowLayoutPanel With {.AutoSize = True}
        buttons.Controls.AddRange({btnSelect, btnSave})
        _table.Controls.Add(buttons, 1, 5)
        grpMain.Panel.Controls.Add(_table)
        Controls.Add(grpMain)
        ' Every edit to the four boxes raises UserDataChanged, including text set in code through
        ' Server, Account, Password or Port.
        For Each t In {txtServer, txtPort, txtAccount, txtPassword}
            AddHandler t.TextChanged, Sub() RaiseEvent UserDataChanged(Me)
        Next
        AddHandler btnSelect.Click, AddressOf SelectFromCache
        ' Loads the cache fresh, replaces any entry for the same server and rewrites the file; the
        ' port is not stored.
        AddHandler btnSave.Click, Sub()
                                      Dim cache = clsCredentials.Load
                                      cache.AddCredential(Account, Password, Server)
                                      cache.Save()
                                  End Sub
    End Sub

    Private Sub SelectFromCache(sender As Object, e As EventArgs)
        Using f As New frmCredentials
            ' A dismissed dialog leaves the fields untouched.
            If f.ShowDialog(FindForm) <> DialogResult.OK Then Return
            Dim c As New Connection(f.SelectedServer, f.SelectedUsername, f.SelectedPassword)
            Dim cancel As Boolean
            ' Handlers may set cancel to keep the current fields; the credential is split from the
            ' account, so "CORP\jo" gives user "jo" and domain "CORP".
            RaiseEvent CredentialsSelectedFromCache(c.Server, New NetworkCredential(c.UsernameWoDomain, c.Password, c.Domain), cancel)
            If cancel Then Return
            ' These assignments raise UserDataChanged through the text boxes.
            Server = c.Server : Account = c.Username : Password = c.Password
        End Using
    End Sub

    Public Sub EnableMe(enable As Boolean)
        For Each c As Control In {txtServer, txtPort, txtAccount, txtPassword, btnSelect, btnSave}
            c.Enabled = enable
        Next
        If enable Then txtServer.Enabled = ServerControlEnabled
    End Sub

    Public ReadOnly Property CurrentCredential As Connection
        Get
            ' A new snapshot of the current text, so later edits do not change a returned
            ' Connection.
            Return New Connection(Server, Account, Password)
        End Get
    End Property

    Public Property Server As String
        Get
            Return txtServer.Text
        End Get
        Set(value As String)
            txtServer.Text = value
        End Set
    End Property

    Public Property DefaultPort As Short = 389

    Public Property Port As Short
        Get
            Dim p As Short
            ' Blank, non-numeric or out-of-range text gives DefaultPort: "636" gives 636, "abc" or
            ' "70000" gives 389 by default.
            Return If(Short.TryParse(txtPort.Text, p), p, DefaultPort)
        End Get
        Set(value As Short)
            txtPort.Text = value.ToString
        End Set
    End Property

    Public Property Account As String
        Get
            Return txtAccount.Text
        End Get
        Set(value As String)
            txtAccount.Text = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return txtPassword.Text
        End Get
        Set(value As String)
            txtPassword.Text = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Domain As String
        Get
            Return CurrentCredential.Domain
        End Get
        Set(value As String)
            Dim user = Username
            Account = If(String.IsNullOrEmpty(value), user, value & "\" & user)
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Username As String
        Get
            Return CurrentCredential.UsernameWoDomain
        End Get
        Set(value As String)
            Dim dom = Domain
            ' Keeps the current domain: with "CORP\jo", setting "ann" gives "CORP\ann", while a
            ' value already holding "\" or "@" replaces the account as is.
            Account = If(String.IsNullOrEmpty(dom) OrElse value.Contains("\") OrElse value.Contains("@"), value, dom & "\" & value)
        End Set
    End Property

    Public Property ServerControlEnabled As Boolean
        Get
            Return txtServer.Enabled
        End Get
        Set(value As Boolean)
            txtServer.Enabled = value
        End Set
    End Property

    Public Property AccountNullText As String
        Get
            ' The account hint is shown as that box's tooltip.
            Return _tips.GetToolTip(txtAccount)
        End Get
        Set(value As String)
            _tips.SetToolTip(txtAccount, value)
        End Set
    End Property

    Public Property AlternateServerNameLabel As String
        Get
            Return lblServer.Text
        End Get
        Set(value As String)
            lblServer.Text = value
        End Set
    End Property

    Public Property CredentialUseText As String
        Get
            Return lblUse.Text
        End Get
        Set(value As String)
            lblUse.Text = value
        End Set
    End Property

    Public Property HeaderCaption As String
        Get
            Return grpMain.Values.Heading
        End Get
        Set(value As String)
            grpMain.Values.Heading = value
        End Set
    End Property

    Public Property HideSaveCredentialsButton As Boolean
        Get
            Return Not btnSave.Visible
        End Get
        Set(value As Boolean)
            btnSave.Visible = Not value
        End Set
    End Property

    Public Property HideSelectCredentialButton As Boolean
        Get
            Return Not btnSelect.Visible
        End Get
        Set(value As Boolean)
            btnSelect.Visible = Not value
        End Set
    End Property

    Public Property CenterControls As Boolean
        Get
            Return _centerControls
        End Get
        Set(value As Boolean)
            _centerControls = value
            ' Anchoring to no side centers the table in the group box; otherwise it stays at the
            ' top left.
            _table.Anchor = If(value, AnchorStyles.None, AnchorStyles.Top Or AnchorStyles.Left)
        End Set
    End Property

    Public Property HideWebRequestOption As Boolean
    Public Property RequireDomainAndUserForWebRequest As Boolean
End Class
