' Fills a grid with the source domain controllers from page data when the page opens, and on
' validation stores the source LDAP user name and password as a credential for each checked
' controller. Activation must run first, because validation reads each row's Tag to get its
' controller record.
Imports System.ComponentModel

Public Class pageSourceOnPremCacheLDAPAccount : Inherits ctlPageTemplate
    Protected Overrides Sub OnPageActivated()

        ' Clearing first keeps rows from piling up when the page is activated again.
        gridDCs.Rows.Clear()

        For Each dc In CType(PageData("SourceDomainControllerInfo"), CommonClasses.LDAP.Common.DomainControllerInfo())
            ' Cells(0) is left for the selection checkbox that validation reads.
            With gridDCs.Rows(gridDCs.Rows.Add)
                .Cells(1).Value = dc.FQDN
                .Cells(2).Value = dc.SiteName
                .Cells(3).Value = dc.IsGlobalCatalog
                .Cells(4).Value = dc.IsReadOnlyDC
                .Cells(5).Value = dc.OSVersion

                .Tag = dc
            End With

        Next
        MyBase.OnPageActivated()
    End Sub

    Private Sub pageSourceOnPremCacheLDAPAccount_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating

        Dim selectedCount As Integer = 0
        Dim credentials = Ellerix.Components.clsCredentials.Load()
        Dim userName = PageData("SourceLDAPUserName")
        Dim userPassword = PageData("SourceLDAPUserPassword")

        For Each gridRow In gridDCs.Rows.Cast(Of DataGridViewRow)()

            ' EditedFormattedValue also counts a box whose edit is not yet committed.
            If gridRow.Cells(0).EditedFormattedValue Then
                selectedCount += 1
                ' For example, domain "CORP" and user "svc" give "CORP\svc", stored against the
                ' row's FQDN.
                credentials.AddCredential(CType(gridRow.Tag, CommonClasses.LDAP.Common.DomainControllerInfo).NetBiosDomain & "\" & userName,
                                  userPassword,
                                  gridRow.Cells(1).Value.ToString)
            End If
        Next

        If selectedCount = 0 Then
            e.Cancel = True
            ValidatorError.SetError(gridDCs, "At least one DC must be selected " & vbCrLf &
                                    "by checking the box in the first " & vbCrLf &
                                    "column of the list to the left.")
        Else
            ' Credentials are saved only when validation passes.
            credentials.Save()
        End If


    End Sub

End Class
