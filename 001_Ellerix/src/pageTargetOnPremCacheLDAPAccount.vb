Imports System.ComponentModel
Imports Ellerix.CommonClasses.LDAP.Common
Imports Ellerix.Components

Public Class pageTargetOnPremCacheLDAPAccount
    Inherits ctlPageTemplate

    Protected Overrides Sub OnPageActivated()
        ' Cleared first because activation can repeat; otherwise each revisit would append the
        ' same controllers again.
        gridDCs.Rows.Clear()
        For Each _DC As DomainControllerInfo In CType(PageData("TargetDomainControllerInfo"), DomainControllerInfo())
            Dim _row As DataGridViewRow = gridDCs.Rows(gridDCs.Rows.Add())
            _row.Cells(1).Value = _DC.FQDN
            _row.Cells(2).Value = _DC.SiteName
            _row.Cells(3).Value = _DC.IsGlobalCatalog
            _row.Cells(4).Value = _DC.IsReadOnlyDC
            _row.Cells(5).Value = _DC.OSVersion
            ' Validating reads the NetBIOS domain back from this tag.
            _row.Tag = _DC
        Next
        MyBase.OnPageActivated()
    End Sub

    Private Sub pageTargetOnPremCacheLDAPAccount_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        Dim _AddedCredentials As Integer = 0
        Dim _CredentialsSet As clsCredentials = clsCredentials.Load()
        Dim _TargetLogonUser = PageData("TargetLDAPUserName")
        Dim _TargetLogonUserPassword = PageData("TargetLDAPUserPassword")

        For Each _row As DataGridViewRow In gridDCs.Rows
            ' EditedFormattedValue also counts a tick still being edited and not yet committed.
            If _row.Cells(0).EditedFormattedValue Then
                _AddedCredentials += 1
                _CredentialsSet.AddCredential(CStr(DirectCast(_row.Tag, DomainControllerInfo).NetBiosDomain & "\" & _TargetLogonUser), CStr(_TargetLogonUserPassword), _row.Cells(1).Value.ToString())
            End If
        Next

        ' With nothing ticked the page stays open and nothing is saved.
        If _AddedCredentials = 0 Then
            'the error
            e.Cancel = True
            Me.ValidatorError.SetError(gridDCs, "At least one DC must be selected by " + vbCrLf +
            "checking the box in the first column " + vbCrLf +
            "of the list to the left.")
        Else
            'Save changes to an encrypted file.
            _CredentialsSet.Save()
        End If
    End Sub
End Class
