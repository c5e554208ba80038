Imports Infragistics.Win.UltraWinEditors
Imports PowershellScriptExcecutor
Imports Xunit

' Page 10, Migration Options: event-script access level and the settings (.MMP) file.
Public Class WizardLaterMigrationOptionsTests
    <Fact>
    Sub SettingsSavedToAFileComeBackOnTheWelcomePage()
        Dim file = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".MMP")
        Using f = AtPage("pageMigrationOptions"), save = OnFileDialog(file)
            Field(Of UltraCheckEditor)(f, "_chkAutoStartStageTwo").Checked = True
            Field(Of UltraNumericEditor)(f, "_txtMessageDays").Value = 45
            Invoke(f, "butSaveMigrationPackage_Click", Nothing, EventArgs.Empty)
        End Using
        Using f = AtPage("pageWelcome"), open = OnFileDialog(file)
            Field(Of CheckBox)(f, "_chkUseSettingsFile").Checked = True
            Field(Of Button)(f, "_btnBrowseforSettingsFile").PerformClick()
            Field(Of Button)(f, "_btnNext").PerformClick()
            Assert.Equal("pagePlatformSelections", Page(f))
            Assert.True(Field(Of UltraCheckEditor)(f, "_chkAutoStartStageTwo").Checked)
            Assert.Equal(45, CInt(Field(Of UltraNumericEditor)(f, "_txtMessageDays").Value))
        End Using
    End Sub

    ' Each forest's level is set through the credential dialog and Save; the event-script picker then unlocks at the lower one.
    <Fact>
    Sub TheSavedScriptAccessLevelUnlocksTheEventScripts()
        Using f = AtPage("pageMigrationOptions")
            For Each side In {"Source", "Target"}
                Dim creds = Field(Of Ellerix.Components.ADCredentialSelector)(f, "_creds" & side & "AD")
                creds.Server = If(side = "Source", Src, Tgt)
                creds.Account = side.ToUpper & "\Administrator"
                creds.Password = "P@ssw0rd"
                Using OnDialog(Function(d) TypeOf d Is UI.frmCreds, Sub(d)
                                                    Field(Of TextBox)(d, "txtUser").Text = creds.Account
                                                    Field(Of TextBox)(d, "txtPassword").Text = creds.Password
                                                    Field(Of Button)(d, "btnOK").PerformClick()
                                                End Sub)
                    Invoke(f, "btnScripting" & side & "AccessLevel_Click", Nothing, EventArgs.Empty)
                End Using
                Field(Of ComboBox)(f, "_cboScripting" & side & "Level").SelectedItem = If(side = "Source", "Medium", "High")
                Invoke(f, "btnScripting" & side & "LevelSave_Click", Nothing, EventArgs.Empty)
            Next
            Dim picker = Field(Of PowershellScriptingConfigurator.ctlScriptPicker)(f, "_ScriptPickerControl")
            Invoke(picker, "btnUnlock_Click", Nothing, EventArgs.Empty)
            Assert.True(picker.Unlocked)
            Assert.Equal(ScriptingLevels.Medium, picker.UnlockedScriptLevel)
            Assert.True(Field(Of Button)(f, "_btnLoadEventPackage").Enabled)
        End Using
    End Sub
End Class
