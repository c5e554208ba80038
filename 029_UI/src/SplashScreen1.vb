Public NotInheritable Class SplashScreen1

    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The build time comes from the executable's last write time on disk, so copying the file
        ' can change it.
        Dim fi As New IO.FileInfo(Process.GetCurrentProcess.MainModule.FileName)
        lblDetail.Text += "Built on: " & CStr(fi.LastWriteTime) & vbCrLf
        fi = Nothing

        lblDetail.Text += "File Version: " & Process.GetCurrentProcess.MainModule.FileVersionInfo.FileVersion & vbCrLf
        lblVersion.Text = CStr(Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMajorPart) & "." & CStr(Process.GetCurrentProcess.MainModule.FileVersionInfo.FileMinorPart)

        If My.Application.IsOem = False Then
            lblDetail.Text += "Copyright: " & My.Application.Info.Copyright
        End If

        ' Pumps pending messages so the updated labels paint before startup continues.
        My.Application.DoEvents()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Ellerix.TORRADORCommon.EnumAndConstant.GetOEMStatus = True Then
            Me.BackgroundImage = My.Resources.OEM_Splash
            Me.Size = Me.BackgroundImage.Size
            Me.picEllerix.Hide()
            Me.picTagline.Hide()
            lblTitle.Appearance.ForeColor = System.Drawing.Color.FromArgb(5, 11, 88)
            lblDetail.Appearance.ForeColor = System.Drawing.Color.FromArgb(5, 11, 88)
        End If

        If (My.Application.IsDataOnlyVersion = True) Then
            lblTitle.Text = "Ellerix Express Migrator"
            lblVersion.Visible = False
        End If


    End Sub

End Class
