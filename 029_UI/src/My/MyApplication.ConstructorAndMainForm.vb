' Sets up a Windows-authenticated app that allows multiple instances, uses visual styles, saves
' settings on exit and closes with its main form, FormMigration unless Startup replaces it.
Namespace My
    Partial Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()

            Me.MainForm = My.Forms.FormMigration

        End Sub

    End Class
End Namespace
