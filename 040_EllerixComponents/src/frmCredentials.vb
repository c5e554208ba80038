' frmCredentials: picks one entry of the credential cache.
Public Class frmCredentials
    Inherits Form
    Private ReadOnly _list As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    ''' <summary>
    ''' Loaded when the form is built; list items are added in cache order, so a list index is also
    ''' an index into _creds.
    ''' </summary>
    Private ReadOnly _creds As clsCredentials = clsCredentials.Load

    Public Sub New()
        Text = "Select Credentials"
        Size = New Size(420, 300)
        StartPosition = FormStartPosition.CenterParent
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
        Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}
        Dim bar As New Panel With {.Dock = DockStyle.Bottom, .Height = 30}
        bar.Controls.AddRange({ok, cancel})
        Controls.AddRange({_list, bar})
        AcceptButton = ok : CancelButton = cancel
        ' Each row shows "server  (user)"; passwords are never displayed.
        _list.Items.AddRange(_creds.Select(Function(c) c.Server & "  (" & c.Username & ")").ToArray)
        ' Preselects the first entry, so pressing OK at once returns it.
        If _list.Items.Count > 0 Then _list.SelectedIndex = 0
        ' A double-click closes the dialog with OK only when a row is selected.
        AddHandler _list.DoubleClick, Sub() If _list.SelectedIndex >= 0 Then DialogResult = DialogResult.OK
    End Sub

    Private ReadOnly Property Selected As Connection
        Get
            ' With no selection, such as an empty cache, empty strings are returned instead of
            ' Nothing.
            Return If(_list.SelectedIndex < 0, New Connection("", "", ""), _creds(_list.SelectedIndex))
        End Get
    End Property

    Public ReadOnly Property SelectedServer As String
        Get
            Return Selected.Server
        End Get
    End Property

    Public ReadOnly Property SelectedUsername As String
        Get
            Return Selected.Username
        End Get
    End Property

    Public ReadOnly Property SelectedPassword As String
        Get
            Return Selected.Password
        End Get
    End Property
End Class
