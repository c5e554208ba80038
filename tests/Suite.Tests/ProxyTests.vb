Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.MSOL
Imports Ellerix.Proxies
Imports Ellerix.Proxies.Powershell
Imports PowershellScriptExcecutor
Imports PowershellScriptingConfigurator
Imports Xunit

' One PowershellProxy.exe for the class, started from the tests' folder as ProxyClient would from a program's
' (under the runner AppDomain.BaseDirectory is the runner's folder), and shut down by its Shutdown request.
Public Class ProxyFixture
    Implements IDisposable
    Private ReadOnly _proxy As Process
    Public ReadOnly Instance As PowershellProxyInstance
    Public ReadOnly Connect As [Return]

    Public Sub New()
        _proxy = StartProxy()
        Instance = New PowershellProxyInstance
        Connect = Instance.ProxyClient.ConnectToExchangePowershell("SOURCE\Administrator", "P@ssw0rd", "127.0.0.2", False, PowershellAuthTypes.Kerberos)
    End Sub

    ' The proxy, started when none runs (Nothing when one already does), once its mailslot is there.
    Public Shared Function StartProxy() As Process
        If MailSlotWriter.SlotExists(ProxyClient.ProxySlotName) Then Return Nothing
        Dim proxy = Process.Start(New ProcessStartInfo(Path.Combine(Path.GetDirectoryName(GetType(ProxyFixture).Assembly.Location), "PowershellProxy.exe")) With {.UseShellExecute = False})
        For i = 1 To 300
            If MailSlotWriter.SlotExists(ProxyClient.ProxySlotName) Then Exit For
            Thread.Sleep(100)
        Next
        Return proxy
    End Function

    ' Shuts a started proxy down with its workers, on a request from a caller that is still connected.
    Public Shared Sub StopProxy(proxy As Process, callerID As Guid)
        Call New MailSlotWriter(ProxyClient.ProxySlotName, 0).WriteData(New Method(Method.Methods.Shutdown, callerID, True), False)
        If Not proxy.WaitForExit(20000) Then proxy.Kill()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _proxy IsNot Nothing Then StopProxy(_proxy, Instance.ProxyClient.CallerID)
    End Sub
End Class

Public Class ProxyTests
    Implements IClassFixture(Of ProxyFixture)
    Private ReadOnly F As ProxyFixture
    Private ReadOnly Pc As ProxyClient

    Public Sub New(f As ProxyFixture)
        Me.F = f
        Pc = f.Instance.ProxyClient
    End Sub

    <Fact>
    Sub AnOnPremisesSessionListsTheSeededMailboxes()
        Assert.Equal(HttpStatusCode.OK, F.Connect.Code)
        Dim r = Pc.CallExchangePowershellScript(F.Connect.SessionID, "Get-Mailbox")
        Assert.Equal(HttpStatusCode.OK, r.Code)
        Assert.Equal({"alice", "bob", "carol"}, r.Value.ToComplexList.Select(Function(m) CStr(m.ToComplexType.PropValue("SamAccountName"))))
    End Sub

    <Fact>
    Sub AVariableSetIsUsedByALaterScript()
        Assert.Equal(HttpStatusCode.OK, Pc.SetVariable(F.Connect.SessionID, "who", "bob").Code)
        Dim r = Pc.CallExchangePowershellScript(F.Connect.SessionID, "Get-Mailbox -Identity $who | Select-Object -ExpandProperty Name")
        Assert.Equal("Bob Baker", r.Value?.Value)
    End Sub

    ' A variable removed (set to Nothing) reads back as the caller's default; one that is set, as its value.
    <Fact>
    Sub AVariableThatIsNotThereReadsAsTheDefault()
        Pc.SetVariable(F.Connect.SessionID, "gone", "here")
        Assert.Equal("here", Pc.GetVariable(F.Connect.SessionID, "gone", "none").Value?.Value)
        Pc.SetVariable(F.Connect.SessionID, "gone", Nothing)
        Dim r = Pc.GetVariable(F.Connect.SessionID, "gone", "none")
        Assert.Equal(HttpStatusCode.OK, r.Code)
        Assert.Equal("none", r.Value?.Value)
    End Sub

    ' As the migration does: the event script gets the proxy's runner in $o365exo and calls it.
    <Fact>
    Sub AnEventScriptRunsCmdletsThroughTheRunner()
        Dim file = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".sdf")
        Dim ev As New ScriptEvent With {.EventName = "After mailbox", .EventID = "PostMailboxEnd", .EventDescription = "", .EventEnabled = True, .AppVariables = New ScriptVariableCollection,
                                        .EventScript = "$Result = $o365exo.RunScript('Get-Mailbox | Select-Object -ExpandProperty Name')"}
        ev.AppVariables.Add("o365exo", "runner", Nothing, "EllerixEXOProxyScriptRunner", ScriptingLevels.Advanced)
        ev.AppVariables.Add("Result", "set by the script", Nothing, "object", ScriptingLevels.Low)
        Call New ctlScriptPicker With {.ScriptPackageIdentifier = "TORRADOR", .PersistedStorageFileLocation = file, .DesignerEventsList = New BindingList(Of ScriptEvent) From {ev}}.SaveScripts()
        Dim script = (New ScriptExecutor(file))("PostMailboxEnd")
        script.AppVariables("o365exo").Value = New EllerixEXOProxyScriptRunner(F.Connect.SessionID, Pc)
        script.Run()
        Assert.Equal(New Object() {"Alice Able", "Bob Baker", "Carol Cole"}, script.AppVariables("Result").Value)
    End Sub

    <Fact>
    Sub AWrongPasswordComesBackAsTheError()
        Dim r = Pc.ConnectToExchangePowershell("TARGET\Administrator", "wrong", "127.0.0.3", False, PowershellAuthTypes.Kerberos)
        Assert.Equal(HttpStatusCode.InternalServerError, r.Code)
        Assert.Contains("password is incorrect", CType(r.Value.Value, Exception).Message)
    End Sub

    ' Disconnecting releases the caller's sessions: the next caller finds the session with one reference (its own).
    <Fact>
    Sub DisconnectReleasesTheCallersSessions()
        Dim a As New ProxyClient(True)
        Assert.Equal(HttpStatusCode.Accepted, a.ConnectToProxy.Code)
        Assert.Equal(HttpStatusCode.OK, a.ConnectToExchangePowershell("Administrator", "P@ssw0rd", "127.0.0.2", False, PowershellAuthTypes.Kerberos).Code)
        Dim bye = a.DisconnectFromProxy
        Assert.Equal("Caller disconnect completed.", bye.Value?.Value)
        Dim b As New ProxyClient(True)
        b.ConnectToProxy()
        Dim again = b.ConnectToExchangePowershell("Administrator", "P@ssw0rd", "127.0.0.2", False, PowershellAuthTypes.Kerberos)
        b.DisconnectFromProxy()
        Assert.EndsWith("Reference count is now: 1.", CStr(again.Value?.Value))
    End Sub

    ' The proxy's callers share a session from their own threads: references they add and release at once all count.
    <Fact>
    Sub ReferencesAddedAndReleasedOnManyThreadsAllCount()
        Using ps As New ExchangePowershellProxy("SOURCE\Administrator", "P@ssw0rd")
            Tasks.Parallel.For(0, 4, Sub(i) Enumerable.Range(0, 200000).ToList().ForEach(Sub(j) ps.AddRef()))
            Assert.Equal(800001, ps.ReferenceCount)
            Tasks.Parallel.For(0, 4, Sub(i) Enumerable.Range(0, 200000).ToList().ForEach(Sub(j) ps.ReleaseRef()))
            Assert.Equal(1, ps.ReferenceCount)
        End Using
    End Sub

    ' A caller's first call on a new queue thread, while another caller's script runs on the session, waits for that
    ' script instead of clearing its commands under it.
    <Fact>
    Sub AFirstCallOnANewThreadLeavesARunningScriptAlone()
        Using ps As New ExchangePowershellProxy("SOURCE\Administrator", "P@ssw0rd")
            ps.ConnectExchangePowershell("127.0.0.2", False, Management.Automation.Runspaces.AuthenticationMechanism.Kerberos)
            Dim slow = Tasks.Task.Run(Function() ps.CallScript("[System.Threading.Thread]::Sleep(1500); 'done'"))
            Thread.Sleep(500)
            Dim other As New Thread(Sub() ps.GetVariable("who", Nothing))
            other.Start()
            other.Join()
            Assert.Equal("done", CStr(slow.Result.Single.BaseObject))
        End Using
    End Sub

    <Fact>
    Sub AGraphSessionInTheWorkerListsUsersAndEndsWithTheSession()
        F.Instance.DoConnectExch = False
        Dim users = F.Instance.GetAllMsolUser("TENANT\Administrator", "P@ssw0rd")
        Assert.Contains("administrator@tenant.local", users.Select(Function(u) u.UserPrincipalName), StringComparer.OrdinalIgnoreCase)
        Assert.Equal(HttpStatusCode.OK, Pc.CloseMSOLPowershellSession(F.Instance.MsolSessionID).Code)
        For i = 1 To 50
            If Not CBool(Pc.MSOLSessionExists("TENANT\Administrator").Value.Value) Then Return
            Thread.Sleep(200)
        Next
        Assert.Fail("The Graph worker still holds the session after it was closed.")
    End Sub
End Class
