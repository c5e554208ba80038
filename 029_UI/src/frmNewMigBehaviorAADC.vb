''' <summary>
''' Loads the AADC rich-text resource into the form, and saves the "don't show" checkbox as a 1 or 0
''' app setting.
''' </summary>
Public Class frmNewMigBehaviorAADC

    Private Sub frmNewMigBehaviorAADC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtAADC.Rtf = My.Resources.AADC
    End Sub

    Private Sub chkDontShow_CheckedChanged(sender As Object, e As EventArgs) Handles chkDontShow.CheckedChanged
        ' This runs on every toggle, so unchecking writes 0 over any earlier 1.
        Ellerix.TORRADORCommon.HelperClass.PersistAppSetting("DoNotShowAADCInfo", If(chkDontShow.Checked, 1, 0), False, "")
    End Sub
End Class
