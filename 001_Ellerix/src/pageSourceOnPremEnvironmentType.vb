' Wizard page whose validation picks the next page: with yes selected, a same-forest choice goes
' to target credentials and otherwise to source credentials, and the choice is stored in PageData
' under SameForest; with yes unselected, validation is cancelled.
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.Common

Public Class pageSourceOnPremEnvironmentType
    Inherits ctlPageTemplate

    Protected Overrides Sub OnPageActivated()
        MyBase.OnPageActivated()

    End Sub


    Private Sub pageSourceOnPremEnvironmentType_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Validating
        If optYES.Checked Then
            If chkSameForest.Checked Then
                Me.NextPageType = GetType(pageTargetOnPremEnvironmentCredentials)
                PageData("SameForest") = True
            Else
                Me.NextPageType = GetType(pageSourceOnPremEnvironmentCredentials)
                PageData("SameForest") = False
            End If


        Else
            ' Cancelling the Validating event stops the page from losing focus.
            e.Cancel = True
        End If
    End Sub

End Class
