' frmLicenseManager: the licence manager window (LicenseWizard-torrador.exe) that hosts the licensing page.
Public Class frmLicenseManager
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    Public Sub New()
        Text = "License Manager"
        ClientSize = New Size(436, 470)
        Controls.Add(New pageHomeLicensing With {.Dock = DockStyle.Fill})
    End Sub
End Class
