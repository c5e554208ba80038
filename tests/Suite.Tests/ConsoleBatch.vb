Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Threading
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects

' A batch folder as the wizard writes it (Master.dat, <key>.dat, <key>.<state>) and the console opened on it
' as "MigConsole.exe $$=<folder>" opens it. Keys are user names: "ALICE.mp" is alice, pending.
Public Class ConsoleBatch
    Implements IDisposable
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath, "console-" & Guid.NewGuid.ToString("N"))
    Public Console As FrmNewConsole

    ' startedBefore: console.dat says the batch was started before, so it opens paused.
    Public Sub New(startedBefore As Boolean, ParamArray files() As String)
        Directory.CreateDirectory(Folder)
        ' The wizard's per-user work queue, where the console marks itself running while work is queued.
        Directory.CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Ellerix", "MBMM", "WorkQueue"))
        Dim master = Path.Combine(Folder, "Master.dat")
        Dim mp As New MigrationPackage With {.BatchName = "Batch1"}
        mp.PackageVersion = mp.PackageVersionConstantInternal
        mp.SourceEnvironment.DomainController = New EllerixDomainController("127.0.0.2", "389", "Administrator", "SOURCE", "P@ssw0rd", False)
        mp.TargetEnvironment.DomainController = New EllerixDomainController("127.0.0.3", "389", "Administrator", "TARGET", "P@ssw0rd", True)
        mp.SaveToFile(master)
        For Each f In files
            Dim user = Path.GetFileNameWithoutExtension(f).ToLower
            Dim pkg = MigrationPackage.LoadFromFile(master)
            Dim sel As New MigrationSelection
            sel.SourceRecipient.DisplayName = user
            sel.SourceRecipient.PrimarySmtp = user & "@source.local"
            sel.MigratedState.MigrationLogs.Add("Migration of " & user & " started.")
            pkg.MigrationSelections.Add(sel)
            pkg.SaveToFile(Path.Combine(Folder, f))
            Dat(user.ToUpper, "displayname", user, "smtp", user & "@source.local")
        Next
        If startedBefore Then
            Using fs = File.Create(Path.Combine(Folder, "console.dat"))
                Call New BinaryFormatter().Serialize(fs, New Dictionary(Of String, Object) From {{"BatchHasAlreadyBeenStartedOnce", True}})
            End Using
        End If
    End Sub

    ' Adds name/value pairs to <key>.dat.
    Public Sub Dat(key As String, ParamArray nameValues() As Object)
        Using fp As New FileProps(Path.Combine(Folder, key & ".dat"))
            fp.GetDatafromFile()
            For i = 0 To nameValues.Length - 1 Step 2
                fp.SetProp(CStr(nameValues(i)), nameValues(i + 1))
            Next
            fp.WriteDataToFIle()
        End Using
    End Sub

    ' MigConsole.exe started in its own process on a batch folder, as "MigConsole.exe $$=<folder>".
    Public Shared Function StartConsole(folder As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(Path.GetDirectoryName(GetType(FrmNewConsole).Assembly.Location), "MigConsole.exe")}"" ""$$={folder}""") With {.UseShellExecute = False})
    End Function

    ' The directories back to the seed, for the classes after one that migrated.
    Public Shared Sub ResetDirectories()
        Using reset = Process.Start(New ProcessStartInfo("bash", "stubs/directory/directory.sh reset") With {.UseShellExecute = False, .WorkingDirectory = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(ConsoleBatch).Assembly.Location), ".."))})
            reset.WaitForExit()
        End Using
    End Sub

    Public Function Files() As String()
        Return Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray
    End Function

    Public Function Open() As FrmNewConsole
        Dim app As Object = GetType(FrmNewConsole).Assembly.GetType("My.MyProject").GetProperty("Application", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        app.GetType.GetProperty("InternalCommandLine", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(app, New ReadOnlyCollection(Of String)({"$$=" & Folder}))
        app.SplashScreen = New frmSplash
        ' My.Application.Info describes MigConsole.exe (its folder holds the worker), not the test runner.
        GetType(Microsoft.VisualBasic.ApplicationServices.ApplicationBase).GetField("m_AssemblyInfo", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(app, New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(GetType(FrmNewConsole).Assembly))
        Console = New FrmNewConsole
        Try
            Console.Show()
        Catch ex As ObjectDisposedException When Console.IsDisposed
        End Try
        Return Console
    End Function

    ' The grid as the user sees it: key -> State column.
    Public Function States() As Dictionary(Of String, String)
        Return Grid.Rows.Cast(Of Infragistics.Win.UltraWinGrid.UltraGridRow).ToDictionary(Function(r) CStr(r.Cells("Display Name").Value), Function(r) CStr(r.Cells("State").Value))
    End Function

    Public ReadOnly Property Grid As Infragistics.Win.UltraWinGrid.UltraGrid
        Get
            Return Field(Of Infragistics.Win.UltraWinGrid.UltraGrid)(Console, "_UltraGrid1")
        End Get
    End Property

    ' Selects the row of one mailbox, as a click on it does.
    Public Sub SelectRow(user As String)
        For Each r As Infragistics.Win.UltraWinGrid.UltraGridRow In Grid.Rows
            r.Selected = CStr(r.Cells("Display Name").Value) = user
        Next
        Application.DoEvents()
    End Sub

    ' Opens the grid's context menu (its Opening handler sets which actions apply) and clicks the item.
    Public Sub ContextClick(item As String)
        Dim menu = Field(Of ContextMenuStrip)(Console, "_ContextMenuStrip_working")
        Dim e As New System.ComponentModel.CancelEventArgs
        Invoke(Console, "ContextMenuStrip_working_Opening", menu, e)
        Dim mi = menu.Items.OfType(Of ToolStripMenuItem).First(Function(i) i.Text = item)
        If e.Cancel OrElse Not mi.Enabled Then Throw New InvalidOperationException(item & " is not offered")
        mi.PerformClick()
        Application.DoEvents()
    End Sub

    ' Runs a test on its own UI thread, as the console runs on the main thread of its own process (its Load
    ' names that thread, which can be done once per thread). That thread is the only one that pumps: two
    ' threads reading one X connection crash in Xlib or hang waiting for an event the other one took.
    Public Shared Sub Run(body As Action)
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    WindowsFormsSynchronizationContext.AutoInstall = False
                                    SynchronizationContext.SetSynchronizationContext(New ThreadContext)
                                    body()
                                Catch ex As Exception
                                    err = ex
                                End Try
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        ' A closed console's CPU sampler ends after its half-second sleep; one still asleep when the runner exits is
        ' aborted, and its handler appends to UnhandledExceptions.txt (two at once fail the run) and opens a box.
        Thread.Sleep(1000)
        If err IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(err).Throw()
    End Sub

    ' Mono's WindowsFormsSynchronizationContext posts every thread's background-worker progress to the first
    ' UI thread; this one posts it to the thread that made it, which owns the console.
    Private Class ThreadContext
        Inherits SynchronizationContext
        Private ReadOnly _target As New Control

        Public Sub New()
            _target.CreateControl()
        End Sub

        Public Overrides Sub Post(d As SendOrPostCallback, state As Object)
            _target.BeginInvoke(d, state)
        End Sub

        Public Overrides Sub Send(d As SendOrPostCallback, state As Object)
            _target.Invoke(d, state)
        End Sub
    End Class

    Public Shared Function WaitFor(condition As Func(Of Boolean), seconds As Integer) As Boolean
        Dim till = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > till Then Return False
            Application.DoEvents()
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ' The MigConsole.exe that this process (a wizard in it) started, found by its parent; Nothing till then.
    Public Shared Function StartedConsole() As Process
        Return Process.GetProcesses().FirstOrDefault(Function(p) ProcFile(p, "status").Contains($"PPid:{vbTab}{Process.GetCurrentProcess.Id}{vbLf}") AndAlso ProcFile(p, "cmdline").Contains("MigConsole.exe"))
    End Function

    ' The batch folder a console was started on ("$$=<folder>", the wizard's backslashes as the file system's separators).
    Public Shared Function BatchOf(console As Process) As String
        Return ProcFile(console, "cmdline").Split(ChrW(0)).First(Function(a) a.StartsWith("$$=")).Substring(3).Replace("\"c, "/"c)
    End Function

    Private Shared Function ProcFile(p As Process, name As String) As String
        Try
            Return File.ReadAllText($"/proc/{p.Id}/{name}")
        Catch ex As IOException
            Return ""
        End Try
    End Function

    ' Closes the console as the user does, answering its prompts (close with mailboxes pending: yes).
    Public Sub Close()
        If Console IsNot Nothing AndAlso Not Console.IsDisposed Then
            Field(Of Windows.Forms.Timer)(Console, "_DispatchTimer").Enabled = False
            WaitFor(Function() Not Field(Of System.ComponentModel.BackgroundWorker)(Console, "_BGWDispatcher").IsBusy, 30)
            Console.GetType.GetField("_DelegateProcessKickedOffOnce", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(Console, True)
            Using New DialogAnswerer("Yes")
                Console.Close()
            End Using
            Console.Dispose()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
