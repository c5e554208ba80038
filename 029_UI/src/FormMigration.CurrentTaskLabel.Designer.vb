Partial Class FormMigration
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblcurrentTask As Infragistics.Win.Misc.UltraLabel
End Class
