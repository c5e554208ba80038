' Start of the rollback utility: FrmRollBack is the main form; IsOem as the other programs of the suite read it.
Namespace My
    Partial Friend Class MyApplication
        Public IsOem As Boolean = Global.Ellerix.TORRADORCommon.EnumAndConstant.GetOEMStatus()

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.ellerix.utils.FrmRollBack
        End Sub
    End Class
End Namespace
