Imports System.Collections.ObjectModel
Imports System.Management.Automation.Host
Imports System.Net
Imports Xunit

' 005's HeadlessPowershellHost, the host the proxy and the engine give their PowerShell sessions, asked by PowerShell for a choice.
Public Class PowershellHostTests
    ' Without an interactive session (as under Mono) no user can answer: like Prompt, the choice prompt fails and shows no input box.
    <Fact>
    Sub AChoicePromptWithoutAUserFailsWithoutAnInputBox()
        Dim host As New Powershell.HeadlessPowershellHost(New NetworkCredential("Administrator", "P@ssw0rd", "TARGET"))
        Dim choices As New Collection(Of ChoiceDescription) From {New ChoiceDescription("&Yes"), New ChoiceDescription("&No")}
        Using answer As New DialogAnswerer("OK")
            Assert.Throws(Of System.Management.Automation.PSNotImplementedException)(Function() host.UI.PromptForChoice("Confirm", "Remove the mailbox?", choices, 0))
            Assert.Empty(answer.Seen)
        End Using
    End Sub
End Class
