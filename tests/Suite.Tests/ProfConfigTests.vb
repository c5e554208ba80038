Imports System.IO
Imports ComponentFactory.Krypton.Toolkit
Imports Ellerix.Applications.Exchange
Imports Xunit

Public Class ProfConfigTests
    ' Opened as the wizard's profile-update page opens it (FormMigration.ProfileManagerConfig.vb).
    Private Shared Function Open(path As String) As frmProfConfig
        Dim f As New frmProfConfig()
        Dim text = File.ReadAllText(path)
        f.txtConfigFile.Text = text
        f.txtConfigFilePath.Text = path
        f.LoadConfig(text)
        Return f
    End Function

    <Fact>
    Sub TheDownloadOptionIsSavedUnderTheNameLoadReads()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "[Profile Update Manager]" & vbCrLf & "cachedmode=FORCEON" & vbCrLf & "cachedModeDownloadOption=HeadersThenFull" & vbCrLf)
        Using f = Open(path)
            Dim mode = Field(Of ComboBox)(f, "_cboHeaderMode")
            Assert.Equal(2, mode.SelectedIndex)
            mode.SelectedIndex = 3
            Using New DialogAnswerer("Yes")
                Invoke(f, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Assert.Contains("cachedModeDownloadOption=Full", File.ReadAllText(path))
        Using f = Open(path)
            Assert.Equal(3, Field(Of ComboBox)(f, "_cboHeaderMode").SelectedIndex)
        End Using
    End Sub

    ' Closing Outlook with reopen afterwards comes back from a load and a save as it was.
    <Fact>
    Sub ReopenAfterClosingOutlookIsKeptThroughLoadAndSave()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "[Profile Update Manager]" & vbCrLf & "ForceCloseOutlook=TRUE" & vbCrLf & "ReopenOutlookAfterClose=TRUE" & vbCrLf)
        Using f = Open(path)
            Using New DialogAnswerer("Yes")
                Invoke(f, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Assert.Contains("ReopenOutlookAfterClose=True", File.ReadAllText(path))
    End Sub

    ' A config opened after another keeps none of the other's settings that its own file leaves out.
    <Fact>
    Sub AConfigOpenedAfterAnotherKeepsNoneOfTheOthersSettings()
        Dim first = IO.Path.GetTempFileName(), second = IO.Path.GetTempFileName()
        File.WriteAllText(first, "[Profile Update Manager]" & vbCrLf & "puffile=a.puf" & vbCrLf & "mapiAuthAnon=YES" & vbCrLf & "pstReconnectLoc=\\srv\a" & vbCrLf & "pstReconnectCopyLocal=YES" & vbCrLf & "TargetAutoDiscoverURL=https://autodiscover.a.example" & vbCrLf & "SourceEnvironmentGuid=11111111-2222-3333-4444-555555555555" & vbCrLf)
        File.WriteAllText(second, "[Profile Update Manager]" & vbCrLf & "enableRPCEncryption=YES" & vbCrLf & "pstReconnectLoc=\\srv\b" & vbCrLf)
        Using f = Open(first)
            ' As the browse button loads a file.
            Dim text = File.ReadAllText(second)
            f.txtConfigFile.Text = text
            f.txtConfigFilePath.Text = second
            f.LoadConfig(text)
            Using New DialogAnswerer("Yes")
                Invoke(f, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Dim saved = File.ReadAllText(second)
        Assert.Contains("enableRPCEncryption=YES", saved)
        For Each setting In {"puffile", "mapiAuthAnon", "pstReconnectCopyLocal", "TargetAutoDiscoverURL", "11111111-2222"}
            Assert.DoesNotContain(setting, saved)
        Next
    End Sub

    ' Cancelling the save's file dialog leaves the editor open with its changes.
    <Fact>
    Sub CancellingTheSaveDialogKeepsTheEditorOpen()
        Using f As New frmProfConfig()
            f.Show()
            Using New DialogAnswerer("Cancel")
                Invoke(f, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
            End Using
            Assert.True(f.Visible)
        End Using
    End Sub

    ' Turning anonymous MAPI authentication off again goes back to leaving RPC encryption as it is.
    <Fact>
    Sub UncheckingAnonymousAuthenticationLeavesRpcEncryptionAlone()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "[Profile Update Manager]" & vbCrLf & "mapiAuthAnon=YES" & vbCrLf)
        Using f = Open(path)
            Field(Of CheckBox)(f, "_chkMapiAuthAnon").Checked = False
            Using New DialogAnswerer("Yes")
                Invoke(f, "btnSaveConfig_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        Assert.DoesNotContain("enableRPCEncryption", File.ReadAllText(path))
    End Sub

    ' A config with Windows line endings, its last line a one-character switch with no line end, loads as written.
    <Fact>
    Sub ACrLfConfigWithAOneCharacterSwitchLoadsAsWritten()
        Dim path = IO.Path.GetTempFileName()
        File.WriteAllText(path, "[Profile Update Manager]" & vbCrLf & "TargetAutoDiscoverURL=https://autodiscover.example/x" & vbCrLf & "CachedModeSyncAgePreserveExisting=0")
        Using f = Open(path)
            Assert.Equal("https://autodiscover.example/x", Field(Of KryptonTextBox)(f, "_txtOL2016Autodiscover").Text)
            Assert.False(Field(Of KryptonCheckBox)(f, "_chkPreserveExistingValueFirst").Checked)
        End Using
    End Sub
End Class
