Partial Public Class FormMigrationLight
    Inherits System.Windows.Forms.Form

End Class
