''' <summary>
''' Shows an available update beside the installed version and lets the user accept it (Yes) or
''' dismiss it (Cancel); callers must set both properties before showing it, or loading closes it at
''' once with Cancel.
''' </summary>
Public Class UpdateDialog

    ''' <summary>
    ''' Read by key on load: ProductName, Version, BuildDate, DownloadURL and ReleaseNotes.
    ''' </summary>
    Public Property UpdateData As Hashtable
    Public Property InstalledVersion As String

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub UpdateDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If String.IsNullOrEmpty(_InstalledVersion) Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Return
        End If

        If _UpdateData Is Nothing Then
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
            Return
        End If

        ' The label's Tag holds the format template, and the product name fills its first
        ' placeholder.
        lblVersion.Text = String.Format(lblVersion.Tag, _UpdateData.Item("ProductName"))

        lblInstalled.Values.ExtraText = _InstalledVersion
        LblAvailable.Values.ExtraText = _UpdateData.Item("Version")
        lblBuildDate.Values.ExtraText = _UpdateData.Item("BuildDate")
        lblURL.Values.ExtraText = _UpdateData.Item("DownloadURL")
        txtNotes.Text = _UpdateData.Item("ReleaseNotes")

    End Sub

End Class
