Imports System.ComponentModel

''' <summary>
''' Binds to the source domain controller with the entered account and stores what the later source pages read.
''' </summary>
Public Class pageSourceOnPremEnvironmentCredentials

    ''' <summary>
    ''' Server and account need text that is not blank, while the password only has to be non-empty.
    ''' A failed check cancels before any directory work is done.
    ''' </summary>
    Private Sub pageSourceOnPremEnvironmentCredentials_Validating(sender As Object, e As CancelEventArgs) Handles Me.Validating
        ValidatorError.SetError(credsOnPrem, Nothing)
        If String.IsNullOrWhiteSpace(credsOnPrem.Server) OrElse String.IsNullOrWhiteSpace(credsOnPrem.Account) OrElse String.IsNullOrEmpty(credsOnPrem.Password) Then
            ValidatorError.SetError(credsOnPrem, "The server, account and password must all be entered.")
            e.Cancel = True
            Exit Sub
        End If
        ' The page is marked busy before the bind, and the Finally block frees it on every path
        ' out of the Try.
        OnPageBusy(Me, False)
        Try
            ' An error text from ReadEnvironment cancels the move. A bind that throws, for example
            ' on wrong credentials, is caught below with a prefix.
            Dim err = OnPremSetup.ReadEnvironment("Source", credsOnPrem.Server, credsOnPrem.Port, credsOnPrem.Account, credsOnPrem.Password)
            If err IsNot Nothing Then
                ValidatorError.SetError(credsOnPrem, err)
                e.Cancel = True
            End If
        Catch ex As Exception
            ValidatorError.SetError(credsOnPrem, "Unable to read the environment from Active Directory: " & ex.Message)
            e.Cancel = True
        Finally
            OnPageFree(Me)
        End Try
    End Sub

End Class
