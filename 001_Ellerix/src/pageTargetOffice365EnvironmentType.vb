Public Class pageTargetOffice365EnvironmentType

    Private Sub pageTargetOffice365EnvironmentType_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        '   Reset validation errors
        ValidatorError.SetError(optNO, Nothing)
        ValidatorError.SetError(optYES, Nothing)

        '   Tell the system what page is next
        If optYES.Checked Then
            '   Make sure 64bit OS is installed
            If System.Environment.Is64BitOperatingSystem = False Then
                ' On a 32-bit OS neither NextPageType nor the choice is recorded.
                MsgBox("In order to migrate to Office 365 you must run the Ellerix Migration Suite for Exchange on a 64bit version of Windows.", MsgBoxStyle.Exclamation, "64bit OS required")
                PageValidated = False
                Exit Sub
            End If
            ' The next page is the one bound to optYES in the designer.
            NextPageType = ContolPageExtender.GetAssociatedWizardPage(optYES)
            PageData("TargetToOffice365") = True
        ElseIf optNO.Checked Then
            NextPageType = ContolPageExtender.GetAssociatedWizardPage(optNO)
            PageData("TargetToOffice365") = False
        Else
            ' Nothing chosen: cancel validation and flag both buttons, since the error belongs to
            ' the pair.
            e.Cancel = True
            ValidatorError.SetError(optNO, "At least one of the options must be selected")
            ValidatorError.SetError(optYES, "At least one of the options must be selected")
            Exit Sub
        End If
    End Sub
End Class
