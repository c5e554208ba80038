Imports System.ComponentModel
Imports System.IO
Imports PowershellScriptExcecutor
Imports PowershellScriptingConfigurator
Imports Xunit

Public Class EventScriptTests
    ' A script written in the console's picker and editor, saved, then run by the migration's ScriptExecutor.
    <Fact>
    Sub AScriptSavedFromTheEditorRunsWithItsVariables()
        ' A fresh GUID folder for each run means the saved EventScripts.sdf never meets a file
        ' from an earlier run.
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString, "EventScripts.sdf")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' This is the only event the picker offers, and each of its variables carries a name, a
        ' description, a default, a type and the level it needs.
        Dim ev As New ScriptEvent With {.EventName = "Before mailbox", .EventID = "PreMailboxStart", .MinimumScriptLevel = ScriptingLevels.Low, .AppVariables = New ScriptVariableCollection}
        ev.AppVariables.Add("UserName", "the mailbox", "alice", "string", ScriptingLevels.Low)
        ev.AppVariables.Add("Result", "set by the script", "", "string", ScriptingLevels.Low)
        Dim picker As New ctlScriptPicker With {.ScriptPackageIdentifier = "TORRADOR", .PersistedStorageFileLocation = file, .DesignerEventsList = New BindingList(Of ScriptEvent) From {ev}}
        ' The unlock handler answers through its ByRef arguments: it allows the unlock and grants
        ' High, which is above the event's Low minimum.
        AddHandler picker.UnlockRequested, Sub(ByRef ok As Boolean, ByRef level As ScriptingLevels)
                                               ok = True
                                               level = ScriptingLevels.High
                                           End Sub
        ' The editor opens while btnCreateEditScript_Click is still running, so the edit is made
        ' from a 200 ms timer whose ticks fire during that call.
        Using host As New Form, t As New Timer With {.Interval = 200}
            host.Controls.Add(picker)
            host.Show()
            AddHandler t.Tick, Sub()
                                   Dim ed = Application.OpenForms.OfType(Of frmScriptEditor).FirstOrDefault
                                   If ed Is Nothing OrElse Not ed.Visible Then Return
                                   ' The timer stops before the edit, so the script line is
                                   ' appended only once.
                                   t.Stop()
                                   Field(Of Control)(ed, "_txtScript").Text &= "$Result = ""moved $UserName""" & vbCrLf
                                   Invoke(ed, "btnOk_Click", Nothing, EventArgs.Empty)
                               End Sub
            t.Start()
            ' Unlocking comes first, so the create/edit call runs at the level the handler
            ' granted.
            Invoke(picker, "btnUnlock_Click", Nothing, EventArgs.Empty)
            Using New DialogAnswerer("Yes")
                Invoke(picker, "btnCreateEditScript_Click", Nothing, EventArgs.Empty)
            End Using
        End Using
        ' A ScriptExecutor reads back the file the picker saved and finds the event by its
        ' EventID.
        Dim script = (New ScriptExecutor(file))("PreMailboxStart")
        Assert.True(script.EventEnabled)
        ' UserName is changed to "bob" after loading, and "moved $UserName" then gives "moved
        ' bob", not the saved "alice", so the script reads the variable when it runs.
        script.AppVariables("UserName").Value = "bob"
        script.Run()
        Assert.Equal("moved bob", script.AppVariables("Result").Value)
    End Sub
End Class
