' frmSplash: the console's start-up splash (My.Application.SplashScreen); lblStatus shows each start-up step.
Public Class frmSplash
    Inherits Form
    ''' <summary>
    ''' Start-up code sets this label's Text to report progress. It stays docked to the bottom edge.
    ''' </summary>
    Friend WithEvents lblStatus As New Label With {.Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft, .BackColor = Color.Transparent}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = False
        Size = New Size(480, 280)
        ' The resource image is stretched to the fixed 480 by 280 size, whatever its own
        ' dimensions.
        BackgroundImage = My.Resources.Resources.ConsoleSplash
        BackgroundImageLayout = ImageLayout.Stretch
        Controls.Add(lblStatus)
        ' The title label is transparent so the background image shows through behind it.
        Controls.Add(New Label With {.Text = "Migration Console", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(Font.FontFamily, 16), .BackColor = Color.Transparent})
    End Sub
End Class
