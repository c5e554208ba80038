' When the page is activated, writes the current time as ticks into a per-user registry value
' marking that setup ran to completion.
Imports Microsoft.Win32

Public Class pageCompleted
    Inherits ctlPageTemplate

    Protected Overrides Sub OnPageActivated()
        MyBase.OnPageActivated()

        Dim rkCU = Registry.CurrentUser
        ' The key is created if absent, otherwise opened, so each activation overwrites the value.
        Using rk = rkCU.CreateSubKey("Software\Ellerix\Mailbox Migration Manager 6.7\Control", RegistryKeyPermissionCheck.ReadWriteSubTree)
            rk.SetValue("SetupRanToCompletion", DateTime.Now.Ticks, RegistryValueKind.QWord)
        End Using

    End Sub


End Class
