Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Xunit

' Runs against the source domain controller of the directory stand-in.
Public Class SolutionSettingsTests
    Private Shared Function Open() As SolutionSettings
        Return New SolutionSettings("127.0.0.2", 389, "Administrator", "SOURCE", "P@ssw0rd")
    End Function

    <Fact>
    Sub ValuesWrittenToTheDirectoryAreReadBackByANewSession()
        Dim path = "\\share\logs\" & Guid.NewGuid.ToString
        Using s = Open()
            s.EllerixContainer.Settings("SAL") = "Low"
            s.EllerixContainer.Settings("SAL") = "High"
            s.Products.Product("Suite Tests").Settings("ConsolidatedLogsLocation") = path
        End Using
        Using s = Open()
            Assert.Equal("High", s.EllerixContainer.Settings.Value("SAL"))
            Dim product = s.Products.Product("Suite Tests").Settings
            Assert.Equal(path, product.Value("ConsolidatedLogsLocation"))
            Assert.False(product.ContainsKey("ConsolidatedLogsEnabled"))
        End Using
    End Sub
End Class
