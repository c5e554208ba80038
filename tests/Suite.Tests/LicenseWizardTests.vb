Imports System.IO
Imports System.Linq
Imports ComponentFactory.Krypton.Toolkit
Imports Xunit

' 021 licence manager (LicenseWizard-torrador.exe) on the licence stand-in, which always refuses: each job ends in the page's own message.
Public Class LicenseWizardTests
    ' Install: the manager opens with no licence; a pasted key is verified and refused, and no install button appears.
    <Fact>
    Sub InstallingAPastedKeyEndsInTheKeyError()
        Using frm As New frmLicenseManager, answer As New DialogAnswerer("OK")
            frm.Show()
            Dim page = frm.Controls.OfType(Of pageHomeLicensing).Single
            Assert.Equal("No license exists on this host.", Field(Of KryptonHeaderGroup)(page, "_grpLicensing").ValuesSecondary.Heading)
            Field(Of KryptonButton)(page, "_btnInstallLicense").PerformClick()
            Field(Of KryptonTextBox)(page, "_txtLicenseKeyToInstall").Text = "----- key -----" & vbCrLf & "rAAAbc12+/=" & vbCrLf & "-----"
            Field(Of KryptonButton)(page, "_btnVerifyLicenseKey").PerformClick()
            Assert.StartsWith("License Key Error: Error validating license key." & vbCrLf, Assert.Single(answer.Seen))
            Assert.False(Field(Of KryptonButton)(page, "_btnInstallThisLicense").Visible)
        End Using
    End Sub

    ' Export: with no licence on this host the page says so and stays on the main screen.
    <Fact>
    Sub ExportingWithNoLicenceSaysThereIsNone()
        Using frm As New frmLicenseManager, answer As New DialogAnswerer("OK")
            frm.Show()
            Dim page = frm.Controls.OfType(Of pageHomeLicensing).Single
            Field(Of KryptonButton)(page, "_btnExportLicense").PerformClick()
            Assert.Equal({"No License: No license exists for export on this host."}, answer.Seen)
            Assert.False(Field(Of KryptonHeaderGroup)(page, "_grpExportLicense").Visible)
        End Using
    End Sub

    ' Import: the export file picked in the open dialog is read and refused, and no preview is shown.
    <Fact>
    Sub ImportingAnExportFileEndsInImportFailed()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".export.pslic")
        IO.File.WriteAllText(file, "exported licence")
        Using frm As New frmLicenseManager, answer As New DialogAnswerer("OK"), t As New Timer With {.Interval = 200}
            frm.Show()
            Dim page = frm.Controls.OfType(Of pageHomeLicensing).Single
            AddHandler t.Tick, Sub()
                                   Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Modal AndAlso f.Visible AndAlso TypeOf f IsNot frmLicenseManager)
                                   Dim name = dlg?.Controls.OfType(Of ComboBox).FirstOrDefault(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                                   If name Is Nothing Then Return
                                   Dim pick = If(name.Text = file, "Cancel", "Open")
                                   name.Text = file
                                   dlg.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = pick).PerformClick()
                               End Sub
            t.Start()
            Field(Of KryptonButton)(page, "_btnImportLicense").PerformClick()
            Assert.StartsWith("Import Failed: The exported license details could not be imported.", Assert.Single(answer.Seen))
            Assert.False(Field(Of KryptonHeaderGroup)(page, "_grpImportLicensePreview").Visible)
        End Using
        IO.File.Delete(file)
    End Sub
End Class
