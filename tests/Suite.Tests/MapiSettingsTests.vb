Imports Xunit

' 022: MapiSettings, the per-user settings of the mailbox copy (retry delays, autodiscover endpoints); nothing in this tree constructs it yet.
Public Class MapiSettingsTests
    ' Values set are read back by a new instance, unset ones give their defaults, and a stored old modern-auth host pattern is widened and saved.
    <Fact>
    Sub SavedSettingsAndDefaultsAreReadBack()
        Dim settings As New MapiSettings
        Try
            settings.CopyItemsRetryDelayMS = 750
            settings.CopyItemsRetryDelayIncreaseFactor = 1.5F
            settings.ModernAuthAutoDiscoverHostsPattern = "outlook\.office365\.com|autodiscover\.outlook\.com|autodiscover-s\.outlook\com"
            Dim again As New MapiSettings
            Assert.Equal((750, 1.5F, 20000), (again.CopyItemsRetryDelayMS, again.CopyItemsRetryDelayIncreaseFactor, again.CopyItemsTotalDelayMsBeforeFail))
            Assert.Matches(again.ModernAuthAutoDiscoverHostsPattern, "autodiscover-s.outlook.de")
            Assert.Equal(again.ModernAuthAutoDiscoverHostsPattern, New MapiSettings().GetValue(Of String)("ModernAuthAutoDiscoverHostsPattern"))
        Finally
            For Each n In [Enum].GetNames(GetType(MapiSettings.SettingNames))
                settings.Remove(n)
            Next
            Field(Of Microsoft.Win32.RegistryKey)(settings, "_rk").DeleteValue("#PropChangeSerialNum#", False)
        End Try
    End Sub
End Class
