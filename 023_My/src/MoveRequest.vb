' MoveRequest: asks the local user whether a remote console user may move mailboxes into this batch (DoNewRemoteUserMoveRequest).
Public Class MoveRequest
    Inherits Form
    ''' <summary>
    ''' Both fields must be set before the dialog is shown, because OnLoad reads them only once,
    ''' into the label text.
    ''' </summary>
    Public _RequestingUser As String
    Public _RequestingHost As String

    Public Sub New()
        Text = "Remote move request"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 130)
        ' Each button's DialogResult closes the dialog. Allow returns OK and Refuse returns
        ' Cancel, and AcceptButton and CancelButton map Enter and Escape to them.
        Dim ok As New Button With {.Text = "Allow", .DialogResult = DialogResult.OK, .Location = New Point(240, 92)}
        Dim no As New Button With {.Text = "Refuse", .DialogResult = DialogResult.Cancel, .Location = New Point(330, 92)}
        Controls.AddRange({New Label With {.Name = "lblRequest", .Location = New Point(12, 12), .Size = New Size(396, 70)}, ok, no})
        AcceptButton = ok
        CancelButton = no
    End Sub

    Protected Overrides Sub OnLoad(e As EventArgs)
        ' The label is found by its Name "lblRequest", so that name must match the one given in
        ' the constructor.
        Controls("lblRequest").Text = String.Format("{0} on {1} asks to move mailboxes between migration consoles. While the move runs, this console's batch is changed remotely. Allow it?", _RequestingUser, _RequestingHost)
        MyBase.OnLoad(e)
    End Sub
End Class
