' Shows a dialog that lists license SKUs fetched through a PowerShell proxy and lets the user pick
' one. The caller must set PowershellProxy, PSUserName and PSPassword before showing it, or Load
' cancels and closes the form. The list is filled on Load and again on each Refresh. It keeps only
' SKUs with a successfully provisioned plan that matches the exchange pattern. OK stores the
' chosen SKU part number in SelectedLicense.
Imports Ellerix.MSOL
Imports System.Text.RegularExpressions

Public Class FrmO365LicChooser

    Public PowershellProxy As Ellerix.MSOL.PowershellProxyInstance = Nothing
    Public PSUserName As String = String.Empty
    Public PSPassword As String = String.Empty
    Private _SelectedLicense As String
    ''' <summary>
    ''' Rebuilt on every refresh and keyed by SkuPartNumber ignoring case, so ToDictionary throws if
    ''' two SKUs differ only by case.
    ''' </summary>
    Private Licenses As Dictionary(Of String, MSOLAccountSKU)
    Public ReadOnly Property SelectedLicense() As String
        Get
            Return _SelectedLicense
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        If Me.LVLicenses.SelectedItems.Count = 0 Then
            MsgBox("You have not selected a license from the list to be assigned. Please select a valid license from the list and try again.",
                   MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly,
                   "No License Selected")
            Exit Sub
        Else
            ' Only the first selected item counts; its Text is the SkuPartNumber placed in column
            ' zero.
            _SelectedLicense = Me.LVLicenses.SelectedItems(0).Text
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub FrmO365LicChooser_Load(sender As Object, e As EventArgs) Handles Me.Load
        If PowershellProxy Is Nothing OrElse PSUserName = String.Empty OrElse PSPassword = String.Empty Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
            Exit Sub
        End If

        DoLicenseListView()
    End Sub

    Private Sub DoLicenseListView()
        LVLicenses.Items.Clear()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        Dim skus = PowershellProxy.GetMsolMSOLAccountSKUs(PSUserName, PSPassword, False)
        Me.Licenses = skus.ToDictionary(Function(__) __.SkuPartNumber, StringComparer.OrdinalIgnoreCase)

        For Each lic In skus
            Dim bInclude As Boolean = False

            ' One matching plan is enough to list the SKU. For example, "EXCHANGE_S_STANDARD"
            ' matches, "EXCHANGE_S_ARCHIVE" does not, and a bare "exchange" fails because the
            ' group needs at least one more character.
            For Each sp In lic.ServicePlans
                If sp.ProvisioningStatus.ToLower = "success" AndAlso
                    Regex.IsMatch(sp.ServicePlanName, "^exchange(?:.(?!archive|foundation|analytics))+$", RegexOptions.IgnoreCase) Then
                    'regex first of all makes sure the plan name starts with "exchange",
                    'but then it makes sure archive/foundation/analytics
                    'do not appear anywhere after it in the plan name

                    bInclude = True
                    Exit For
                End If
            Next

            If bInclude Then
                Dim lvi As New ListViewItem(lic.SkuPartNumber)
                lvi.SubItems.Add(lic.PrepaidUnits.Enabled)
                lvi.SubItems.Add(lic.PrepaidUnits.LockedOut)
                lvi.SubItems.Add(lic.ConsumedUnits.ToString)
                Me.LVLicenses.Items.Add(lvi)
            End If
        Next
        ' If the proxy call throws, this line is never reached and the wait cursor stays.
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        DoLicenseListView()
    End Sub
End Class
