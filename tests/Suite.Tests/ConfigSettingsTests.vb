Imports System.IO
Imports Ellerix.TORRADORConfigSettingsManager
Imports Xunit

Public Class ConfigSettingsTests
    ''' <summary>
    ''' Each tuple adds a control to the root form and registers the one property of it that the
    ''' manager saves and restores.
    ''' </summary>
    Private Shared Function Manager(root As Form, ParamArray settings() As (c As Control, prop As String)) As ConfigSettingsManager
        Dim m As New ConfigSettingsManager(New ComponentModel.Container) With {.RootControl = root, .CompanyName = "Ellerix", .ProductVersion = New Version(6, 7)}
        For Each s In settings
            root.Controls.Add(s.c)
            m.SetPropertyNames(s.c, {s.prop})
        Next
        Return m
    End Function

    ' As the wizard saves its settings file (FormMigration.SavedSelectionsAndSettings.vb) and loads it back (FormMigration.WizardWelcomeAndCredentials.vb).
    <Fact>
    Sub ControlValuesAndContactOptionsComeBackFromTheSettingsFile()
        ' GetTempFileName creates the .tmp file itself; the .mmp path derived from it is a new
        ' name.
        Dim file = Path.GetTempFileName.Replace(".tmp", ".mmp")
        Dim ou As New TextBox With {.Name = "txtContactOU", .Text = "OU=Contacts"}
        Dim contacts = Manager(New Form, (ou, "Text"))
        Dim days As New NumericUpDown With {.Name = "txtMessageDays", .Value = 30}, stage As New CheckBox With {.Name = "chkAutoStartStageTwo", .Checked = True}
        Dim notes As New TextBox With {.Name = "txtNotes", .Text = "saved"}
        Dim m = Manager(New Form, (days, "Value"), (stage, "Checked"), (notes, "Text"))
        m.AdditionalConfigs("ContactOptions") = contacts.SaveConfig
        Assert.True(m.SaveConfig(file))

        ' Every value is changed so that only a real restore can bring the saved ones back.
        days.Value = 0 : stage.Checked = False : notes.Text = "current" : ou.Text = ""
        Dim n = Manager(New Form, (days, "Value"), (stage, "Checked"), (notes, "Text"))
        ' notes is excluded from restore, so it keeps "current" rather than the saved "saved".
        n.SetDoNotRestoreValue(notes, True)
        n.ConfigFile = file
        n.LoadConfig()
        Assert.True(n.AdditionalConfigs.Contains("ContactOptions"))
        n.RestoreValues()
        ' 30D is written as a Decimal because NumericUpDown.Value is a Decimal.
        Assert.Equal({30D, True, "current"}, {days.Value, stage.Checked, notes.Text})
        ' The nested stream goes back through the contacts manager's own LoadConfig and restore.
        contacts.LoadConfig(CType(n.AdditionalConfigs("ContactOptions"), MemoryStream))
        contacts.RestoreValues()
        Assert.Equal("OU=Contacts", ou.Text)
    End Sub

    ' A settings file holding a type the manager never writes (a Uri as its other values) fails to load as any bad file does.
    <Fact>
    Sub ASettingsFileWithAnUnexpectedTypeIsRefused()
        Dim file = Path.GetTempFileName.Replace(".tmp", ".mmp")
        Dim m = Manager(New Form)
        ' The Uri is saved without complaint; only loading the file refuses it.
        m.OtherValues = New Uri("http://example.invalid/")
        Assert.True(m.SaveConfig(file))
        ' Assert.Throws(Of Exception) passes only for exactly Exception, not a subclass, so the
        ' message checked is the manager's own.
        Assert.Equal("Could not deserialize the configuration file.", Assert.Throws(Of Exception)(Sub() m.LoadConfig()).Message)
    End Sub
End Class
