' SimpleDialog: the labelled rows and OK/Cancel buttons shared by the wizard's small code-built dialogs.
Public Class SimpleDialog
    Inherits Form
    ''' <summary>
    ''' Two columns, filled in add order. Each AddRow call adds a label and then a control, so they
    ''' pair up row by row.
    ''' </summary>
    Private ReadOnly _rows As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoSize = True, .Padding = New Padding(8)}
    Protected ReadOnly btnOK As New Button With {.Text = "OK"}
    ''' <summary>
    ''' Cancel closes through its own DialogResult without calling Accept. OK has none, so it closes
    ''' the form only when Accept returns True.
    ''' </summary>
    Protected ReadOnly btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New(title As String)
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False : MaximizeBox = False
        AutoSize = True : AutoSizeMode = AutoSizeMode.GrowAndShrink
        ' RightToLeft flow places the first control added, Cancel, at the right edge, so OK sits
        ' to its left.
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        buttons.Controls.AddRange({btnCancel, btnOK})
        Controls.Add(_rows) : Controls.Add(buttons)
        AcceptButton = btnOK : CancelButton = btnCancel
        ' Pressing Enter also clicks btnOK through AcceptButton, so it goes through the same
        ' Accept check.
        AddHandler btnOK.Click, Sub() If Accept() Then DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Subclasses call this from field initializers, which VB runs after the base constructor, so
    ''' _rows already exists. The order of the calls decides the order of the rows.
    ''' </summary>
    Protected Function AddRow(Of T As Control)(label As String, c As T) As T
        c.Width = 300
        _rows.Controls.Add(New Label With {.Text = label, .AutoSize = True, .Anchor = AnchorStyles.Left})
        _rows.Controls.Add(c)
        Return c
    End Function

    ''' <summary>
    ''' The default accepts at once. Subclasses override it to validate or apply input, and return
    ''' False to keep the dialog open.
    ''' </summary>
    Protected Overridable Function Accept() As Boolean
        Return True
    End Function
End Class
