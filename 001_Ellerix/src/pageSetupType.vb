''' <summary>
''' Picks which part of the environment this run sets up; each option is bound to its first page in the designer.
''' </summary>
Public Class pageSetupType

    Private Sub pageSetupType_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        ValidatorError.SetError(optTarget, Nothing)
        For Each opt In {optSourceOnPrem, optSourceOffice365, optTarget}
            If opt.Checked Then
                NextPageType = ContolPageExtender.GetAssociatedWizardPage(opt)
                Exit Sub
            End If
        Next
        e.Cancel = True
        ValidatorError.SetError(optTarget, "One of the options must be selected")
    End Sub

End Class
