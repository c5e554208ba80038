Imports System.Collections.ObjectModel
Imports System.Management.Automation.Host
Imports System.Net
Imports Xunit

' 005's HeadlessPowershellHost, the host the proxy and the engine give their PowerShell sessions, asked by PowerShell for a choice.
Public Class PowershellHostTests
    ' Without an interactive session (as under Mono) the choice is typed into an input box; OK accepts the offered answer.
    <Fact>
    Sub AChoicePromptAcceptedAsOfferedAnswersTheFirstChoice()
        Dim host As New Powershell.HeadlessPowershellHost(New NetworkCredential("Administrator", "P@ssw0rd", "TARGET"))
        Dim choices As New Collection(Of ChoiceDescription) From {New ChoiceDescription("&Yes"), New ChoiceDescription("&No")}
        Using answer As New DialogAnswerer("OK")
            Assert.Equal(0, host.UI.PromptForChoice("Confirm", "Remove the mailbox?", choices, 0))
            Assert.Contains(answer.Seen, Function(s) s.Contains("1 = &No"))
        End Using
    End Sub
End Class
