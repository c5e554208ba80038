' Lets the user pick one policy from Active Directory in a modal dialog. The caller sets Mode and
' ADInfo before showing the form. On load, Mode chooses which helper query to run with the domain
' controller credentials from ADInfo, and the form lists one item per returned policy. Selecting
' an item stores it in Selection and enables OK, so after an OK result the caller reads Selection,
' whose Tag holds the policy object. Missing setup, an empty result or a failing item ends the
' dialog with Abort.
Imports Ellerix.AppUtils.Security
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.Diagnostic
Imports Ellerix.TORRADORCommon.Properties
Imports Ellerix.TORRADORCommon.Deployment
Imports Ellerix.TORRADORCommon.GUI
Imports Mapi
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win.UltraWinListView

Public Class FrmPolicyBrowser

    ''' <summary>
    ''' Each value picks which kind of policy Load queries; None is the default of Mode and makes
    ''' Load abort.
    ''' </summary>
    Public Enum DialogMode
        MRMPolicys = 1
        UMPolicys = 2
        ASPolicys = 3
        None = 0
    End Enum
    Public Mode As DialogMode = DialogMode.None
    Public ADInfo As Ellerix.TORRADORCommon.DomainObjects.ADEnvironment
    ''' <summary>
    ''' Set to the first selected item, or Nothing when no item is selected; the caller reads it
    ''' after the dialog closes.
    ''' </summary>
    Public Selection As UltraListViewItem = Nothing

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub FrmPolicyBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The caller must set both fields before the form loads; otherwise the dialog closes with
        ' Abort and no query runs.
        If Mode = DialogMode.None OrElse ADInfo Is Nothing Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Me.Close()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        ' Pumps pending messages so the wait cursor appears before the blocking directory query.
        My.Application.DoEvents()

        Dim Policys As New ArrayList
        ' Mode holds a single value, so at most one of these three queries runs.
        If Mode = DialogMode.MRMPolicys Then
            Policys = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.GetMailboxManagementPolicies(ADInfo, _
                                                                               ADInfo.DomainController.Domain, _
                                                                               ADInfo.DomainController.UserName, _
                                                                               ADInfo.DomainController.Password)
        End If
        If Mode = DialogMode.UMPolicys Then
            Policys = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.GetUMMailboxPolicies(ADInfo, _
                                                                               ADInfo.DomainController.Domain, _
                                                                               ADInfo.DomainController.UserName, _
                                                                               ADInfo.DomainController.Password)
        End If
        If Mode = DialogMode.ASPolicys Then
            Policys = Ellerix.TORRADORCommon.EllerixADHelperClass.EllerixADHelper.GetActiveSynchPolicies(ADInfo, _
                                                                               ADInfo.DomainController.Domain, _
                                                                               ADInfo.DomainController.UserName, _
                                                                               ADInfo.DomainController.Password)
        End If
        If Policys.Count = 0 Then
            Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Me.Close()
        End If

        lvpolicy.Items.Clear()
        ' Suppresses repainting while the items are added, until EndUpdate.
        lvpolicy.BeginUpdate()

        ' pol is late-bound, so its members are resolved at run time and a failing access inside
        ' the Try aborts the dialog.
        For Each pol In Policys
            Dim lvi As UltraListViewItem = lvpolicy.Items.Add(pol.distinguishedName)
            Try
                lvi.Value = pol.PolicyName
                lvi.SubItems(0).Value = pol.whenCreated
                ' Keeps the whole policy object so the caller can reach it through Selection.Tag.
                lvi.Tag = pol
            Catch ex As Exception
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
                Me.Close()
            End Try

        Next
        lvpolicy.EndUpdate()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub lvpolicy_ItemSelectionChanged(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinListView.ItemSelectionChangedEventArgs) Handles lvpolicy.ItemSelectionChanged
        ' OK is enabled whenever an item is selected and disabled when the selection becomes
        ' empty.
        If Not lvpolicy.SelectedItems.Count = 0 Then
            Selection = lvpolicy.SelectedItems(0)
            OK_Button.Enabled = True
        Else
            Selection = Nothing
            OK_Button.Enabled = False
        End If
    End Sub
End Class
