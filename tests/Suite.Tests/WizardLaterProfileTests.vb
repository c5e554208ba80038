Imports Ellerix.Applications.Exchange
Imports Xunit

' Page 11, Outlook Profile Updates: Next builds the Profile Update Manager's prof.config beside the control file and opens it in the editor.
Public Class WizardLaterProfileTests
    <Fact>
    Sub NextBuildsTheProfileConfigurationAndOpensItInTheEditor()
        ' Each run gets its own empty temporary folder for the control file and prof.config.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(dir)
        Dim edited = ""
        ' Message boxes are answered with Yes and OK. The editor dialog records the path it was
        ' given and closes at once, so Next can finish.
        Using f = AtPage("pageProfileManager"), yes As New DialogAnswerer("Yes"), ok As New DialogAnswerer("OK"),
              editor = OnDialog(Function(d) TypeOf d Is frmProfConfig, Sub(d)
                                                        edited = CType(d, frmProfConfig).txtConfigFilePath.Text
                                                        d.Close()
                                                    End Sub)
            Environments(f)
            Field(Of CheckBox)(f, "_chkUseProfileManager").Checked = True
            ' prof.config is written into the same folder as this control file.
            Field(Of Control)(f, "_txtProfileControlFileLocation").Text = IO.Path.Combine(dir, "batch.puf")
            Field(Of Button)(f, "_btnNext").PerformClick()
            ' Next finishes the profile page and moves on to the last page.
            Assert.Equal("pageLast", Page(f))
        End Using
        Dim config = IO.File.ReadAllText(IO.Path.Combine(dir, "prof.config"))
        ' The editor was opened on the config file just written. The path is compared as text
        ' joined with a backslash.
        Assert.Equal(dir & "\prof.config", edited)
        ' The config refers to the control file by its file name alone.
        Assert.Contains("puffile=batch.puf", config)
        Assert.Contains("ExchangeProxyServer=", config)
        ' Next also creates the control file itself.
        Assert.True(IO.File.Exists(IO.Path.Combine(dir, "batch.puf")))
    End Sub

    ' The Config Editor button opens the saved prof.config again rather than a new template.
    <Fact>
    Sub TheConfigEditorReopensTheSavedConfiguration()
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath, Guid.NewGuid.ToString)
        IO.Directory.CreateDirectory(dir)
        ' Records the header mode that the editor shows each time it opens.
        Dim shown As New List(Of Integer)
        Using f = AtPage("pageProfileManager"), yes As New DialogAnswerer("Yes"), ok As New DialogAnswerer("OK")
            Environments(f)
            Field(Of CheckBox)(f, "_chkUseProfileManager").Checked = True
            Field(Of Control)(f, "_txtProfileControlFileLocation").Text = IO.Path.Combine(dir, "batch.puf")
            ' The first pass sees the new template's mode, changes it to 3 and saves. The second
            ' pass shows 3 only if the saved file is reopened.
            For pass = 1 To 2
                Using OnDialog(Function(d) TypeOf d Is frmProfConfig, Sub(d)
                                                          Dim mode = Field(Of ComboBox)(d, "_cboHeaderMode")
                                                          shown.Add(mode.SelectedIndex)
                                                          mode.SelectedIndex = 3
                                                          Invoke(d, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
                                                          d.Close()
                                                      End Sub)
                    Field(Of Button)(f, "_btnShowConfigEditor").PerformClick()
                End Using
            Next
        End Using
        ' 0 is the template's header mode. 3 is the mode saved on the first pass.
        Assert.Equal({0, 3}, shown)
    End Sub
End Class
