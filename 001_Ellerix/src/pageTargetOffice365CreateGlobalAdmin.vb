''' <summary>
''' The global admin page for the target tenant: the source page's work, run on the target tenant's session.
''' </summary>
Public Class pageTargetOffice365CreateGlobalAdmin
    Inherits pageSourceOffice365_03_CreateGlobalAdmin

    Public Sub New()
        NextPageType = GetType(pageTargetOnPremEnvironmentType)
    End Sub

    Protected Overrides Sub OnPageActivated()
        ' The source page reads the Source keys; here they carry the target tenant's session (one run sets up one side).
        For Each key In {"PowershellProxy", "PowershellSessionID", "ExchangeSessionID", "PowershellUsername", "PowershellPassword", "O365TenantName"}
            PageData("Source" & key) = PageData("Target" & key)
        Next
        MyBase.OnPageActivated()
    End Sub

End Class
