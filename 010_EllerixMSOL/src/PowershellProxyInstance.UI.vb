' PowershellProxyInstance: what the migration wizard (029) reads besides ImsOnLineProxy: the tenant's company record as the domain objects keep it, and the domain service-capability flags.
Imports Ellerix.TORRADORCommon.DomainObjects

Partial Public Class PowershellProxyInstance
    Public Function GetCompanyInformation(UserName As String, Password As String) As List(Of EllerixDomainController.CompanyInfo)
        Return GetMsolCompanyInformation(UserName, Password).Select(Function(c) New EllerixDomainController.CompanyInfo With {.DisplayName = c.DisplayName, .OnPremisesSyncEnabled = c.OnPremisesSyncEnabled,
            .OnPremisesLastSyncDateTime = If(c.OnPremisesLastSyncDateTime = Date.MinValue, CType(Nothing, Date?), c.OnPremisesLastSyncDateTime)}).ToList
    End Function
End Class

Partial Public Class MSOLDomain
    Public Enum ServiceCapabilities
        Email = DomainCapabilities.Email
    End Enum
End Class
