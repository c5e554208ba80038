Imports System.ComponentModel
Imports Ellerix.Components

''' <summary>
''' Gives the tenant's migration account (the one cached by the global admin page, else the entered admin) an Exchange licence chosen in frmLicenseChooser.
''' </summary>
Public Class pageSourceOffice365_04_CreateServiceAccounts

    ''' <summary>
    ''' Only an OK reply from the licence call sets this to True, and each click resets it first.
    ''' </summary>
    Private _validated As Boolean

    Private Sub pageSourceOffice365_04_CreateServiceAccounts_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        ' Outside the designer, leaving the page is blocked until a licence call has succeeded.
        If Not Me.DesignMode AndAlso Not _validated Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Uses the username of the cached credential whose Server equals "Office 365 (T)" for tenant
    ''' name T, compared ignoring case. If there is no such credential, it falls back to the entered
    ''' PowerShell username.
    ''' </summary>
    Private Function ServiceAccount() As String
        Dim tenantServer = "Office 365 (" & CStr(PageData("SourceO365TenantName")) & ")"
        Dim cached = clsCredentials.Load.FirstOrDefault(Function(__) tenantServer.Equals(__.Server, StringComparison.OrdinalIgnoreCase))
        Return If(cached?.Username, CStr(PageData("SourcePowershellUsername")))
    End Function

    Private Sub btnLicense_Click(sender As Object, e As EventArgs) Handles btnLicense.Click
        _validated = False
        ValidatorError.SetError(lblLicensing, Nothing)
        Dim proxy = CType(PageData("SourcePowershellProxy"), Proxies.Powershell.ProxyClient)
        Dim msolID As Guid = PageData("SourcePowershellSessionID")
        Dim sku = frmLicenseChooser.ShowDialog(ParentForm, proxy, msolID)
        ' An empty result means the chooser was closed without a choice. Nothing is sent, and
        ' _validated stays False from the reset.
        If String.IsNullOrEmpty(sku) Then Exit Sub
        Dim account = ServiceAccount()
        lblLicensing.Image = My.Resources.loadinfo
        OnPageBusy(Me, False)
        Try
            ' Both names are escaped for single-quoted PowerShell strings, and the doubled braces
            ' give literal braces in the interpolated text. The SkuId is looked up in the tenant
            ' by the chosen SkuPartNumber.
            Dim res = proxy.CallMSOLPowershellScript(msolID, $"Set-MgUserLicense -UserId '{account.EscapePSSingleQuotes}' -AddLicenses @(@{{SkuId=(Get-MgSubscribedSku|?{{$_.SkuPartNumber -eq '{sku.EscapePSSingleQuotes}'}}).SkuId}}) -RemoveLicenses @()", False)
            _validated = res.Code = Net.HttpStatusCode.OK
            lblLicensing.Text = $"{account}: {sku}"
            ' For a TypelessException the simplified exception's message is shown, and otherwise
            ' the reply value's text.
            If Not _validated Then ValidatorError.SetError(lblLicensing, If(TypeOf res.Value Is Proxies.TypelessException, res.Value.ToSimplifiedException.Message, res.Value?.ToString))
        Finally
            ' The Finally block sets the icon and frees the page even when the call throws. That
            ' exception then leaves the click handler.
            lblLicensing.Image = If(_validated, My.Resources.GreenCheck, My.Resources.warning)
            OnPageFree(Me)
        End Try
    End Sub

End Class
