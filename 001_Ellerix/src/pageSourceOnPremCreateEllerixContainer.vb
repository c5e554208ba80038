Imports System.ComponentModel

''' <summary>
''' Makes sure CN=Ellerix exists under the source Exchange organization; Next creates it when missing.
''' </summary>
Public Class pageSourceOnPremCreateEllerixContainer

    ''' <summary>
    ''' Activation only checks for the container and creates nothing. A question icon means Next
    ''' will create it. Any exception, such as a missing org key, is shown on the label and not
    ''' thrown.
    ''' </summary>
    Protected Overrides Sub OnPageActivated()
        MyBase.OnPageActivated()
        ValidatorError.SetError(lblContainer, Nothing)
        Try
            Dim found = OnPremSetup.FindEllerixContainer("Source")
            lblContainer.Image = If(found Is Nothing, My.Resources.question, My.Resources.GreenCheck)
            ' The label ends with the Name of the source organization entry that ReadEnvironment
            ' stored.
            lblContainer.Text = If(found Is Nothing, "The Ellerix container will be created under ", "The Ellerix container exists under ") & CType(PageData("SourceExchangeOrgEntry"), DirectoryServices.DirectoryEntry).Name
        Catch ex As Exception
            lblContainer.Image = My.Resources.warning
            ValidatorError.SetError(lblContainer, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Next creates the container only when it is missing. A failure cancels, so the wizard stays
    ''' on this page.
    ''' </summary>
    Private Sub pageSourceOnPremCreateEllerixContainer_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        ValidatorError.SetError(lblContainer, Nothing)
        ' The loading icon is set just before the directory call, and there is no OnPageBusy call
        ' around it.
        lblContainer.Image = My.Resources.loadinfo
        Try
            OnPremSetup.EnsureEllerixContainer("Source")
            lblContainer.Image = My.Resources.GreenCheck
        Catch ex As Exception
            lblContainer.Image = My.Resources.warning
            ValidatorError.SetError(lblContainer, "Unable to create the Ellerix container: " & ex.Message)
            e.Cancel = True
        End Try
    End Sub

End Class
