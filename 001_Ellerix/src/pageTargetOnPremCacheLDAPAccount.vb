' Lists the target domain controllers from PageData in a grid and, on Validating, caches the
' stored LDAP user and password for each ticked controller before saving the credential store.
Imports System.ComponentModel
Imports Ellerix.CommonClasses.LDAP.Common
Imports Ellerix.Components

Public Class pageTargetOnPremCacheLDAPAccount
    Inherits ctlPageTemplate

    Protected Overrides Sub OnPageActivated()
        gridDCs.Rows.Clear()
        For Each dc As DomainControllerInfo In CType(PageData("TargetDomainControllerInfo"), DomainControllerInfo())
            Dim row As DataGridViewRow = gridDCs.Rows(gridDCs.Rows.Add())
            ' Column 0 is left for the selection checkbox read during validation; columns 1 to 5
            ' hold display values.
            row.Cells(1).Value = dc.FQDN
            row.Cells(2).Value = dc.SiteName
            row.Cells(3).Value = dc.IsGlobalCatalog
            row.Cells(4).Value = dc.IsReadOnlyDC
            row.Cells(5).Value = dc.OSVersion
            row.Tag = dc
        Next
        MyBase.OnPageActivated()
    End Sub

    Private Sub pageTargetOnPremCacheLDAPAccount_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        Dim addedCount As Integer = 0
        Dim credentials As clsCredentials = clsCredentials.Load()
        Dim userName = PageData("TargetLDAPUserName")
        Dim userPassword = PageData("TargetLDAPUserPassword")

        For Each row As DataGridViewRow In gridDCs.Rows
            ' EditedFormattedValue counts a tick that has not yet been committed to the cell.
            If row.Cells(0).EditedFormattedValue Then
                addedCount += 1
                ' The account is qualified with the row's NetBIOS domain, so domain CORP and user
                ' svc give CORP\svc, keyed to the FQDN in column 1.
                credentials.AddCredential(CStr(DirectCast(row.Tag, DomainControllerInfo).NetBiosDomain & "\" & userName), CStr(userPassword), row.Cells(1).Value.ToString())
            End If
        Next

        If addedCount = 0 Then
            'the error
            e.Cancel = True
            Me.ValidatorError.SetError(gridDCs, "At least one DC must be selected by " + vbCrLf +
            "checking the box in the first column " + vbCrLf +
            "of the list to the left.")
        Else
            'Save changes to an encrypted file.
            credentials.Save()
        End If
    End Sub
End Class
