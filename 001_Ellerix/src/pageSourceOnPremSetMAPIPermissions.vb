Imports System.ComponentModel

''' <summary>
''' Grants the MAPI service account Receive-As on the source mailbox databases of the chosen Exchange versions.
''' </summary>
Public Class pageSourceOnPremSetMAPIPermissions

    ''' <summary>
    ''' The account is prefilled with the name ReadEnvironment stored, but only when the box is
    ''' empty, so text entered earlier is kept when the page is shown again.
    ''' </summary>
    Protected Overrides Sub OnPageActivated()
        MyBase.OnPageActivated()
        If String.IsNullOrEmpty(txtMapiAccount.Text) Then txtMapiAccount.Text = CStr(PageData("SourceLDAPUserName"))
    End Sub

    Private Sub pageSourceOnPremSetMAPIPermissions_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        ValidatorError.SetError(txtMapiAccount, Nothing)
        If String.IsNullOrWhiteSpace(txtMapiAccount.Text) Then
            ValidatorError.SetError(txtMapiAccount, "The MAPI account must be entered.")
            e.Cancel = True
            Exit Sub
        End If
        lblPermissions.Image = My.Resources.loadinfo
        OnPageBusy(Me, False)
        Try
            ' The text is trimmed before the lookup. FindUser then drops any DOMAIN\ part.
            Dim err = OnPremSetup.GrantMapiPermissions("Source", txtMapiAccount.Text.Trim)
            If err IsNot Nothing Then
                ValidatorError.SetError(txtMapiAccount, err)
                e.Cancel = True
            End If
        Catch ex As Exception
            ValidatorError.SetError(txtMapiAccount, "Unable to set the permissions: " & ex.Message)
            e.Cancel = True
        Finally
            ' The icon follows e.Cancel, which is set both for a returned error text and for a
            ' caught exception.
            lblPermissions.Image = If(e.Cancel, My.Resources.warning, My.Resources.GreenCheck)
            OnPageFree(Me)
        End Try
    End Sub

End Class
