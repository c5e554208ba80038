' frmNotify: sets a NetControl's latency alert: threshold in ms, alert on/off, beep on/off.
Imports ComponentFactory.Krypton.Toolkit

Public Class frmNotify
    Inherits KryptonForm
    ''' <summary>
    ''' The threshold range is 1 to 60000 ms. NotifyMax clamps any value it is given into this
    ''' range.
    ''' </summary>
    Private ReadOnly _max As New KryptonNumericUpDown With {.Minimum = 1, .Maximum = 60000, .Location = New Point(190, 12), .Width = 90}
    Private ReadOnly _enabled As New KryptonCheckBox With {.Text = "Alert when latency exceeds (ms):", .Location = New Point(12, 14), .AutoSize = True}
    Private ReadOnly _sound As New KryptonCheckBox With {.Text = "Beep on each alert", .Location = New Point(12, 44), .AutoSize = True}
    Private _hostname As String

    Public Sub New()
        ' Both buttons carry a DialogResult, so clicking either one closes the modal dialog with
        ' that result without a click handler.
        Dim ok As New KryptonButton With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(110, 80)}
        Dim cancel As New KryptonButton With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(200, 80)}
        Controls.AddRange({_enabled, _max, _sound, ok, cancel})
        ' Enter presses OK and Esc presses Cancel.
        AcceptButton = ok
        CancelButton = cancel
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ClientSize = New Size(300, 120)
    End Sub

    ''' <summary>
    ''' The caller reads the settings back through these properties after ShowDialog, because the
    ''' form stores nothing itself.
    ''' </summary>
    Public Property NotifyMax As Integer
        Get
            Return CInt(_max.Value)
        End Get
        Set(value As Integer)
            ' Clamping keeps out of range values from reaching the control, which would reject
            ' them. For example, 0 becomes 1 and 90000 becomes 60000.
            _max.Value = Math.Max(_max.Minimum, Math.Min(_max.Maximum, value))
        End Set
    End Property

    Public Property NotifyEnabled As Boolean
        Get
            Return _enabled.Checked
        End Get
        Set(value As Boolean)
            _enabled.Checked = value
        End Set
    End Property

    Public Property PlaySound As Boolean
        Get
            Return _sound.Checked
        End Get
        Set(value As Boolean)
            _sound.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the host also sets the title, so "host1" shows "Latency alert: host1". The getter
    ''' returns the stored value, not the title.
    ''' </summary>
    Public Property Hostname As String
        Get
            Return _hostname
        End Get
        Set(value As String)
            _hostname = value
            Text = "Latency alert: " & value
        End Set
    End Property
End Class
