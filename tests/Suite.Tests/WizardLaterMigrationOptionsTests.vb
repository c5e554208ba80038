Imports Infragistics.Win.UltraWinEditors
Imports PowershellScriptExcecutor
Imports Xunit

' Page 10, Migration Options: event-script access level and the settings (.MMP) file.
Public Class WizardLaterMigrationOptionsTests
    <Fact>
    Sub SettingsSavedToAFileComeBackOnTheWelcomePage()
        ' A GUID in the name gives each run its own settings file in the temp folder.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".MMP")
        ' The save runs inside OnFileDialog(file), so the file dialog that the click opens is
        ' answered with this temp path.
        Using f = AtPage("pageMigrationOptions"), save = OnFileDialog(file)
            ' One check box and one numeric editor are set, so both kinds of control go through
            ' the file.
            Field(Of UltraCheckEditor)(f, "_chkAutoStartStageTwo").Checked = True
            Field(Of UltraNumericEditor)(f, "_txtMessageDays").Value = 45
            ' Calls the click handler directly, with no sender.
            Invoke(f, "btnSaveMigrationPackage_Click", Nothing, EventArgs.Empty)
        End Using
        ' This is a second, separate form, so on it the values can only come from the file.
        Using f = AtPage("pageWelcome"), open = OnFileDialog(file)
            Field(Of CheckBox)(f, "_chkUseSettingsFile").Checked = True
            ' Browse picks the same file through OnFileDialog. The following Next then loads it
            ' and moves on to platform selections.
            Field(Of Button)(f, "_btnBrowseforSettingsFile").PerformClick()
            Field(Of Button)(f, "_btnNext").PerformClick()
            Assert.Equal("pagePlatformSelections", Page(f))
            Assert.True(Field(Of UltraCheckEditor)(f, "_chkAutoStartStageTwo").Checked)
            Assert.Equal(45, CInt(Field(Of UltraNumericEditor)(f, "_txtMessageDays").Value))
        End Using
    End Sub

    ' Each forest's level is set through the credential dialog and Save; the event-script picker then unlocks at the lower one.
    Private Shared Function Unlock(f As UI.FormMigration) As PowershellScriptingConfigurator.ctlScriptPicker
        ' Both forests go through the same steps. Only the server, the domain prefix of the
        ' account and the chosen level differ.
        For Each side In {"Source", "Target"}
            Dim creds = Field(Of Ellerix.Components.ADCredentialSelector)(f, "_creds" & side & "AD")
            creds.Server = If(side = "Source", Src, Tgt)
            creds.Account = side.ToUpper & "\Administrator"
            creds.Password = "P@ssw0rd"
            ' While the access-level button runs, any frmCreds it opens is filled from the
            ' selector's account and password and confirmed with OK.
            Using OnDialog(Function(d) TypeOf d Is UI.frmCreds, Sub(d)
                                                Field(Of TextBox)(d, "txtUser").Text = creds.Account
                                                Field(Of TextBox)(d, "txtPassword").Text = creds.Password
                                                Field(Of Button)(d, "btnOK").PerformClick()
                                            End Sub)
                Invoke(f, "btnScripting" & side & "AccessLevel_Click", Nothing, EventArgs.Empty)
            End Using
            ' Source gets Medium and target gets High. The picker is expected to unlock at the
            ' source's Medium.
            Field(Of ComboBox)(f, "_cboScripting" & side & "Level").SelectedItem = If(side = "Source", "Medium", "High")
            ' Save stores the level chosen in the combo box for that forest.
            Invoke(f, "btnScripting" & side & "LevelSave_Click", Nothing, EventArgs.Empty)
        Next
        Dim picker = Field(Of PowershellScriptingConfigurator.ctlScriptPicker)(f, "_ScriptPickerControl")
        ' Unlocks the picker directly through its handler. The result depends on the two levels
        ' saved above.
        Invoke(picker, "btnUnlock_Click", Nothing, EventArgs.Empty)
        Return picker
    End Function

    <Fact>
    Sub TheSavedScriptAccessLevelUnlocksTheEventScripts()
        Using f = AtPage("pageMigrationOptions")
            Dim picker = Unlock(f)
            Assert.True(picker.Unlocked)
            Assert.Equal(ScriptingLevels.Medium, picker.UnlockedScriptLevel)
            ' Once the picker is unlocked, the Load event package button on the form is enabled.
            Assert.True(Field(Of Button)(f, "_btnLoadEventPackage").Enabled)
        End Using
    End Sub

    ' A script written in the editor for "Before Mailbox Start" is kept, and Save event package writes it to an .evtscripts file.
    <Fact>
    Sub AnEditedScriptIsSavedToAnEventPackage()
        ' The event package goes to a temporary file that is unique to each run.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString & ".evtscripts")
        Using f = AtPage("pageMigrationOptions")
            Dim picker = Unlock(f)
            ' Selects the options tab that holds the picker. Both the tab control and the Tab
            ' property are reached late-bound through Object.
            Field(Of Object)(f, "_MigOptions").SelectedTab = CType(picker.Parent, Object).Tab
            ' Index 1 selects the event that the method's comment names.
            Field(Of ComboBox)(picker, "_cboEvent").SelectedIndex = 1
            Using OnDialog(Function(d) TypeOf d Is PowershellScriptingConfigurator.frmScriptEditor, Sub(d)
                                                ' The script is both given text and marked enabled
                                                ' before OK, so the editor has something to keep.
                                                Field(Of Control)(d, "_txtScript").Text = "$cancelMigration = $false"
                                                Field(Of Object)(d, "_chkScriptEnabled").Checked = True
                                                Field(Of Button)(d, "_btnOk").PerformClick()
                                            End Sub)
                ' The editor opens from this handler, so the OnDialog scope has to surround the
                ' call.
                Invoke(picker, "btnCreateEditScript_Click", Nothing, EventArgs.Empty)
            End Using
            Using OnFileDialog(file)
                Field(Of Button)(f, "_btnSaveEventPackage").PerformClick()
            End Using
        End Using
        ' Checked after the form is disposed. Only the file's existence is asserted, not its
        ' content.
        Assert.True(IO.File.Exists(file))
    End Sub

    ' On a machine where the worker count was never set, Migration Options offers the wizard's default and Next accepts it.
    <Fact>
    Sub AnUnsetConcurrencyMaximumTakesTheDefault()
        Using key = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control")
            ' The False argument means nothing is thrown when the value is already missing. The
            ' key is closed before the form reads it.
            key.DeleteValue("ConsoleTotalWorkProcesses", False)
        End Using
        ' Starting one page earlier lets Next enter Migration Options, which is where the unset
        ' count gets its default. Message boxes on the way are answered with OK.
        Using f = AtPage("pageTargetProperties"), ok As New DialogAnswerer("OK")
            ' Gives the batch its forests and versions, the state the earlier pages leave.
            Environments(f)
            Field(Of UltraCheckEditor)(f, "_chkApplyLanguageSettingToBatch").Checked = False
            Field(Of Button)(f, "_btnNext").PerformClick()
            ' 4 is the default offered when ConsoleTotalWorkProcesses is missing.
            Assert.Equal(4D, Field(Of NumericUpDown)(f, "_TotalMigrationProcesses").Value)
            Field(Of Button)(f, "_btnNext").PerformClick()
            ' The second Next proves that the default passes the page's validation.
            Assert.Equal("pageProfileManager", Page(f))
        End Using
    End Sub

    ' A linked-mailbox credential removed in the Mailbox Ownership tab's dialog and saved does not come back (the DN in lower case, as Mono's registry names its keys).
    <Fact>
    Sub ARemovedLinkedCredentialStaysRemoved()
        ' A new GUID per run keeps an earlier run's key from affecting the final check.
        Dim dn = "dc=linked" & Guid.NewGuid.ToString("N") & ",dc=local"
        Using f = AtPage("pageMigrationOptions")
            Using OnDialog(Function(d) TypeOf d Is UI.frmLinkedCredentials, Sub(d)
                                                ' Adds a credential, fills in its fields, stores it
                                                ' with the header button and then saves the dialog,
                                                ' which writes it away.
                                                Field(Of Button)(d, "_btnAddCredential").PerformClick()
                                                Field(Of TextBox)(d, "_txtDomainDN").Text = dn
                                                Field(Of TextBox)(d, "_txtLinkedDomainController").Text = Src
                                                Field(Of TextBox)(d, "_txtAccount").Text = "SOURCE\Administrator"
                                                Field(Of TextBox)(d, "_txtPassword").Text = "P@ssw0rd"
                                                Field(Of ComponentFactory.Krypton.Toolkit.ButtonSpec)(d, "_btnSaveNewCredential").PerformClick()
                                                Field(Of Button)(d, "_btnSave").PerformClick()
                                            End Sub)
                ' The first opening of the dialog adds the credential. The second opening, below,
                ' removes it.
                Invoke(f, "btnChangeLinkedCreds_Click", Nothing, EventArgs.Empty)
            End Using
            ' Yes answers the confirmation that the remove button raises.
            Using yes As New DialogAnswerer("Yes"), remove = OnDialog(Function(d) TypeOf d Is UI.frmLinkedCredentials, Sub(d)
                                                Dim grid = Field(Of DataGridView)(d, "_gridCredentials")
                                                grid.ClearSelection()
                                                ' Clears any selection and then selects only the row
                                                ' for this DN, so only this credential is removed.
                                                ' First throws if the add did not persist.
                                                grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = dn).Selected = True
                                                Field(Of Button)(d, "_btnRemoveCredential").PerformClick()
                                                Field(Of Button)(d, "_btnSave").PerformClick()
                                            End Sub)
                Invoke(f, "btnChangeLinkedCreds_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Using key = Ellerix.TORRADORCommon.HelperClass.GetAppSettingContainerFromRegistry("Control\LinkedMailboxOverrides\")
            ' Checks the subkey names under the linked-mailbox overrides key, where the saved
            ' credentials are kept per DN.
            Assert.DoesNotContain(dn, key.GetSubKeyNames)
        End Using
    End Sub
End Class
