' Lets the user pick a subscribed license from a grid and returns its SKU part number. The shared
' ShowDialog builds the form, stores the proxy and MSOL ID for later refreshes, fills the grid
' through GetLicenseUsage, then shows it modally. GetLicenseUsage runs Get-MgSubscribedSku through
' the proxy and adds one row for each enabled SKU with a successfully provisioned Exchange service
' plan. The FormClosing handler keeps the dialog open until a row is selected whose available
' count was not marked red.
Imports System.Net
Imports System.Text.RegularExpressions
Imports ComponentFactory.Krypton.Toolkit
Imports Microsoft.VisualBasic.CompilerServices
Imports PowerShellBridge
Imports Ellerix.Proxies
Imports Ellerix.Proxies.Powershell
Imports Ellerix.Proxies.TypelessObject

Public Class frmLicenseChooser
    Private _proxy As ProxyClient
    Private _msolID As Guid

    ''' <summary>
    ''' Returns the selected row's license name, or an empty string if no row is selected once the
    ''' modal loop ends.
    ''' </summary>
    Public Shared Function ShowDialog(owner As Form, proxy As ProxyClient, MSOLID As Guid) As String
        Using frm = New frmLicenseChooser()
            frm._proxy = proxy
            frm._msolID = MSOLID

            ' The grid is filled before the form is shown, so the first paint already holds the
            ' license rows.
            GetLicenseUsage(proxy, frm)

            ' This shared ShowDialog hides the inherited one, so the base Form.ShowDialog is
            ' reached through an instance helper that calls MyBase.
            frm.ShowBaseDialog(owner)
            If frm.gridLicenses.SelectedRows.Count > 0 Then
                Return frm.gridLicenses.SelectedRows(0).Cells("colLicenseName").Value
            Else
                Return ""
            End If
        End Using
    End Function

    Private Shared Sub GetLicenseUsage(proxy As ProxyClient, frm As frmLicenseChooser)
        ' Rows are cleared first so a refresh does not duplicate them. A non-OK status, or a value
        ' that is neither a list nor a single object, leaves the grid empty.
        Dim skusResult = proxy.CallMSOLPowershellScript(frm._msolID, "Get-MgSubscribedSku", True)
        frm.gridLicenses.Rows.Clear()
        If skusResult.Code = HttpStatusCode.OK Then
            If TypeOf skusResult.Value Is ComplexList Then
                For Each lic As ComplexType In CType(skusResult.Value, ComplexList)
                    Dim servicePlans As ComplexEnumerable = lic.PropValue("ServicePlans")
                    ' The pattern needs a plan name starting with "exchange" and rejects any later
                    ' "archive", "foundation" or "analytics". For example, EXCHANGE_S_STANDARD
                    ' matches but EXCHANGE_S_FOUNDATION does not.
                    If lic.PropValue("CapabilityStatus") = "Enabled" AndAlso servicePlans.Any(Function(__) __.ToComplexType.PropValue("ProvisioningStatus") = "Success" AndAlso Regex.IsMatch(__.ToComplexType.PropValue("ServicePlanName"), "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase)) Then
                        Dim name As String = lic.PropValue("SkuPartNumber")

                        Dim used As Integer = lic.PropValue("ConsumedUnits")
                        Dim prepaidUnits As ComplexType = lic.PropValue("PrepaidUnits")
                        Dim total As Integer = prepaidUnits.PropValue("Enabled")
                        Dim locked As Integer = prepaidUnits.PropValue("LockedOut")
                        Dim r As DataGridViewRow = frm.gridLicenses.Rows(frm.gridLicenses.Rows.Add())
                        r.Cells("colLicenseName").Value = name
                        ' Available is Enabled minus ConsumedUnits minus LockedOut. For example,
                        ' 25 enabled, 20 consumed and 5 locked gives 0.
                        r.Cells("colAvailable").Value = (total - used - locked)
                        ' The red fore colour also acts as the "none available" flag that
                        ' FormClosing reads.
                        If r.Cells("colAvailable").Value <= 0 Then
                            r.Cells("colAvailable").Style.ForeColor = Color.Red
                        End If
                    End If
                Next
            ElseIf TypeOf skusResult.Value Is ComplexType Then
                ' A single SKU comes back as one object instead of a list, so the same filter and
                ' row-building steps are repeated here.
                Dim lic As ComplexType = skusResult.Value.ToComplexType()
                Dim servicePlans As ComplexEnumerable = lic.PropValue("ServicePlans")
                If lic.PropValue("CapabilityStatus") = "Enabled" AndAlso servicePlans.Any(Function(__) __.ToComplexType.PropValue("ProvisioningStatus") = "Success" AndAlso Regex.IsMatch(__.ToComplexType.PropValue("ServicePlanName"), "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase)) Then
                    Dim name As String = lic.PropValue("SkuPartNumber")

                    Dim used As Integer = lic.PropValue("ConsumedUnits")
                    Dim prepaidUnits As ComplexType = lic.PropValue("PrepaidUnits")
                    Dim total As Integer = prepaidUnits.PropValue("Enabled")
                    Dim locked As Integer = prepaidUnits.PropValue("LockedOut")
                    Dim r As DataGridViewRow = frm.gridLicenses.Rows(frm.gridLicenses.Rows.Add())
                    r.Cells("colLicenseName").Value = name
                    r.Cells("colAvailable").Value = (total - used - locked)
                    If r.Cells("colAvailable").Value <= 0 Then
                        r.Cells("colAvailable").Style.ForeColor = Color.Red
                    End If

                End If
            End If
        End If
    End Sub

    Private Function ShowBaseDialog(Owner As Form) As DialogResult
        Return MyBase.ShowDialog(Owner)
    End Function

    ''' <summary>
    ''' Cancelling here blocks every way of closing, including the close button, until a usable
    ''' license is selected.
    ''' </summary>
    Private Sub frmLicenseChooser_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If gridLicenses.SelectedRows.Count = 0 Then
            e.Cancel = True
            KryptonMessageBox.Show(Me, "A license must be selected before closing this dialog.", "License not selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            If gridLicenses.SelectedRows(0).Cells("colAvailable").Style.ForeColor = Color.Red Then
                e.Cancel = True
                KryptonMessageBox.Show(Me, "The selected license does not have any available quantity.", "None available", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        ' Reuses the proxy and MSOL ID stored by ShowDialog. Rebuilding the rows resets the
        ' current selection.
        GetLicenseUsage(_proxy, Me)
    End Sub
End Class
