Imports System.ComponentModel
Imports System.IO
Imports PowershellScriptExcecutor
Imports PowershellScriptingConfigurator
Imports Xunit

Public Class ScriptPickerTests
    ' Opening a picker on a saved script package (as the console and wizard do) loads its scripts into the picker's events;
    ' a package saved under another product's identifier is not taken.
    <Fact>
    Sub ASavedPackageLoadsIntoAPickerWithTheSameIdentifierOnly()
        Dim sdf = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".sdf")
        Dim picker = Function(id As String) New ctlScriptPicker With {.ScriptPackageIdentifier = id, .PersistedStorageFileLocation = sdf,
            .DesignerEventsList = New BindingList(Of ScriptEvent) From {New ScriptEvent With {.EventName = "Before mailbox", .EventID = "PreMailboxStart", .EventDescription = "before each mailbox"}}}
        Dim saved = picker("TORRADOR")
        saved.EventsList(0).EventScript = "$Result = 1"
        saved.EventsList(0).EventEnabled = True
        saved.SaveScripts()
        Using host As New Form
            Dim same = picker("TORRADOR"), other = picker("TORRADORExpress")
            host.Controls.AddRange({same, other})
            host.Show()
            Assert.Equal("$Result = 1", same.EventsList(0).EventScript)
            Assert.Equal("Before mailbox (BeforeEvent) - Enabled **", Field(Of ComboBox)(same, "_cboEvent").Text)
            Assert.Null(other.EventsList(0).EventEnabled)
        End Using
        File.Delete(sdf)
    End Sub
End Class
