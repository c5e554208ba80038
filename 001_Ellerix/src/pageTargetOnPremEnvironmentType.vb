''' <summary>
''' A wizard page with a yes/no choice. On activation, no is enabled only when PageData flags
''' TargetToOffice365; otherwise yes is forced. Validation then sets the next page to the one
''' associated with the checked option.
''' </summary>
Public Class pageTargetOnPremEnvironmentType

    Protected Overrides Sub OnPageActivated()
        MyBase.OnPageActivated()

        If CBool(PageData("TargetToOffice365")) Then
            optNO.Enabled = True
        Else
            optNO.Enabled = False
            optYES.Checked = True
        End If

    End Sub

    Private Sub pageTargetOnPremEnvironmentType_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating

        ' Clears earlier errors first, so a choice that is now valid shows no leftover marks.
        ValidatorError.SetError(optNO, Nothing)
        ValidatorError.SetError(optYES, Nothing)

        If optYES.Checked Then
            NextPageType = ContolPageExtender.GetAssociatedWizardPage(optYES)
        ElseIf optNO.Checked Then
            NextPageType = ContolPageExtender.GetAssociatedWizardPage(optNO)
        Else
            ' Cancelling keeps the wizard on this page.
            e.Cancel = True
            ValidatorError.SetError(optNO, "At least one of the options must be selected")
            ValidatorError.SetError(optYES, "At least one of the options must be selected")
        End If

    End Sub

End Class
