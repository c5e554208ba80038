Imports SettingsManager
Imports Xunit

Public Class SettingsManagerTests
    <Fact>
    Sub ValuesOfEachKindAreSavedInTheRegistryAndReadBack()
        Dim settings As New UserAppSettings()
        Dim child = settings("SuiteTests")
        child.SetValue("Count", 42)
        child.SetValue("Name", "source.local")
        child.SetValue("Hosts", New List(Of String) From {"ex1", "ex2"})
        Dim again = (New UserAppSettings())("SuiteTests")
        Assert.Equal(42, again.GetValue(Of Integer)("Count"))
        Assert.Equal("source.local", again.GetValue(Of String)("Name"))
        ' A list round-trips with its items in order.
        Assert.Equal({"ex1", "ex2"}, again.GetValue(Of List(Of String))("Hosts"))
        ' A key that was never set returns the supplied default, 7.
        Assert.Equal(7, again.GetValue(Of Integer)("Missing", 7))
    End Sub

    <Fact>
    Sub SavedSettingsLoadIntoAnotherContainer()
        Dim source = (New UserAppSettings())("SuiteTestsFrom")
        source.SetValue("Timeout", 300)
        ' The exported bytes are loaded into a differently named child.
        Dim bytes = source.SaveSettings()
        Dim target = (New UserAppSettings())("SuiteTestsTo")
        target.LoadSettings(bytes)
        Assert.Equal(300, target.GetValue(Of Integer)("Timeout"))
    End Sub
End Class
