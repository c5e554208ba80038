Imports FZ
Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports Ellerix.CommonClasses.MailSlots
Imports Ellerix.Proxies.Powershell

Friend Module modMain

    ''' <summary>
    ''' Lock object that Main waits on and ShutdownProxy pulses; it carries the shutdown signal
    ''' between the worker threads and the main thread.
    ''' </summary>
    Private ReadOnly _exitLocker As New Object
    ''' <summary>
    ''' Set by Main once it is woken for shutdown. Queue processors and the ClientConnect monitor
    ''' thread poll it to stop their loops.
    ''' </summary>
    Private _exiting As Boolean = False
    ''' <summary>
    ''' Kept in a module field so the mutex stays referenced, and owned, for the whole process
    ''' lifetime; other processes started with the same instance ID detect it in
    ''' InitializeSingleInstance.
    ''' </summary>
    Private _mx As Threading.Mutex

    ''' <summary>
    ''' Declared WithEvents so that _in_DataArrived can bind to its DataArrived event through
    ''' Handles.
    ''' </summary>
    Private WithEvents _in As MailSlotReader
    ''' <summary>
    ''' Stays Nothing until a ClientConnect method arrives. Every reply written by DoMethod goes
    ''' through it, so a reply produced before ClientConnect has no writer to use.
    ''' </summary>
    Private _out As MailSlotWriter
    ''' <summary>
    ''' Replaced on each ConnectExchangePowershell request; every variable, script and cmdlet method
    ''' works against the current instance.
    ''' </summary>
    Private _ps As MSOLPowershellProxy

    ''' <summary>
    ''' One queue per processor thread; an entry at a given index is served only by the thread at
    ''' the same index in _queueProcessors.
    ''' </summary>
    Private _methodQueues As New List(Of Queue(Of Method))
    Private _queueProcessors As New List(Of Threading.Thread)

    ''' <summary>
    ''' Suffixed with MSOLInstanceID so several proxy processes can run side by side, each with its
    ''' own inbound slot.
    ''' </summary>
    Public Const PowershellProxySlotName As String = "Powershell.MSOLProxy.SlotIn.v1.0.0.0-"
    ''' <summary>
    ''' Also suffixed with MSOLInstanceID, so single-instance enforcement applies per instance ID,
    ''' not per machine.
    ''' </summary>
    Public Const MutexName As String = "Powershell-Proxy-Mutex-v1.0.0.0-"
    Public MSOLInstanceID As String = ""
    Public MSOLInstanceGUID As Guid

    ''' <summary>
    ''' Startup runs entirely under _exitLocker. The instance ID is required. Setup order matters:
    ''' the mutex is claimed first, the queues exist before the mailslot can deliver data, and
    ''' Monitor.Wait then releases the lock until ShutdownProxy pulses it. Because the lock is held
    ''' throughout setup, a shutdown request arriving early blocks in ShutdownProxy instead of
    ''' pulsing before anyone waits, so the pulse cannot be lost.
    ''' </summary>
    <STAThread>
    Public Sub Main()
        FZ.IgnoredTypeNames.Add("System.Runtime.Serialization.SafeSerializationManager")

        ' Shows the text of any exception that escapes to the domain or to the WinForms thread
        ' handler in a message box instead of ending silently.
        AddHandler AppDomain.CurrentDomain.UnhandledException, Sub(s, e) MsgBox("Unhandled Exception: " & e.ExceptionObject.ToString)
        AddHandler Windows.Forms.Application.ThreadException, Sub(s, e) MsgBox("Thread Exception:" & e.Exception.ToString)

        SyncLock _exitLocker
            ' The switch must carry exactly 36 characters from hex digits and hyphens, for example
            ' /msolInstanceID=0f8fad5b-d9cb-469f-a165-70867728950e. Without a match, the process
            ' exits with code 5 before any mutex or slot is created.
            If Text.RegularExpressions.Regex.IsMatch(Command, "/msolInstanceID\s*=\s*[a-f0-9-]{36}", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                MSOLInstanceID = Text.RegularExpressions.Regex.Match(Command, "/msolInstanceID\s*=\s*([a-f0-9-]{36})", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value
                MSOLInstanceGUID = New Guid(MSOLInstanceID)
            Else
                Environment.Exit(5)
                Exit Sub
            End If

            ' Each setup step exits on failure. The failing step has already called
            ' Environment.Exit or logged its exception, so Main does nothing more.
            If InitializeSingleInstance() = False Then Exit Sub
            If SetupMethodQueues() = False Then Exit Sub
            If SetupInboundMailslot() = False Then Exit Sub

            Threading.Monitor.Wait(_exitLocker)
            ' Reached only after ShutdownProxy pulses _exitLocker and releases it. Setting the
            ' flag here is what lets the processors leave their loops once ShutdownProxy wakes
            ' them.
            _exiting = True

            ' Polls every 100 ms while any processor thread reports Running once its Background
            ' bit is masked off. This gives a method still in DoMethod time to finish before the
            ' process is ended with code 0.
            While _queueProcessors.Any(Function(__) (__.ThreadState And Not Threading.ThreadState.Background) = Threading.ThreadState.Running)
                Threading.Thread.Sleep(100)
            End While

            Environment.Exit(0)
        End SyncLock

    End Sub

    Private Function SetupMethodQueues() As Boolean
        Try
            ' Defaults to two worker threads. /methodqueues accepts one or two digits, so at most
            ' 99 queues. A value of 0 creates none, which leaves AddMethodToQueue nothing to
            ' choose from.
            Dim cnt As Integer = 2
            If Text.RegularExpressions.Regex.IsMatch(Command, "/methodqueues=[0-9]{1,2}", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                cnt = Integer.Parse(Text.RegularExpressions.Regex.Match(Command, "/methodqueues=([0-9]{1,2})", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups(1).Value)
            End If

            For i As Integer = 1 To cnt
                Dim queue As New Queue(Of Method)
                _methodQueues.Add(queue)

                ' The lambda captures the queue declared inside this iteration, so each thread
                ' gets its own queue and not the last one created.
                Dim t As New Threading.Thread(Sub() MethodQueueProcessor(queue))
                t.Name = "Method Queue Processor #" & i
                ' Background threads do not keep the process alive; shutdown is still coordinated
                ' through _exiting and ShutdownProxy.
                t.IsBackground = True
                t.Start()
                _queueProcessors.Add(t)
            Next

        Catch ex As Exception
            ' Failures are appended to UnhandledExceptions.txt next to the executable, and False
            ' tells Main to stop starting up.
            IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .SetupMethodQueues" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application",, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Return False
        End Try
        Return True
    End Function

    Private Function SetupInboundMailslot() As Boolean
        Try
            ' The inbound slot name is the shared prefix plus the instance ID. Start is called
            ' only after the queues exist because DataArrived immediately routes into
            ' AddMethodToQueue.
            _in = New MailSlotReader(New SlotName(PowershellProxySlotName & MSOLInstanceID))
            _in.Start()
        Catch ex As Exception
            IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .SetupInboundMailslot" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application",, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Return False
        End Try
        Return True
    End Function

    Private Function InitializeSingleInstance() As Boolean
        Dim newInstance As Boolean = False
        ' Requests initial ownership. newInstance comes back False when another process already
        ' created a mutex with this name, and in that case ownership is not granted.
        _mx = New Threading.Mutex(True, MutexName & MSOLInstanceID, newInstance)
        If newInstance = False Then
            ' Without /waitclose a second instance exits at once with code 100. With it, the
            ' process waits for the first instance to release the mutex.
            If Command.IndexOf("/waitclose") >= 0 Then
                Dim timeout As Integer = 30
                Dim cnt As Integer = 0
                If Text.RegularExpressions.Regex.IsMatch(Command, "/waittimeout=[0-9]{1,3}", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    ' The timeout is in seconds, with one to three digits and a default of 30.
                    timeout = Integer.Parse(Text.RegularExpressions.Regex.Match(Command, "/waittimeout=(?<timeout>[0-9]{1,3})", Text.RegularExpressions.RegexOptions.IgnoreCase).Groups("timeout").Value)
                End If
                While True
                    Try
                        ' Each failed WaitOne takes two seconds and adds 2 to cnt. With the
                        ' default of 30, cnt goes 0, 2, …, 30, so the sixteenth failure exits with
                        ' code 101, after about 32 seconds.
                        If _mx.WaitOne(2000) = True Then
                            Exit While
                        Else
                            If cnt >= timeout Then
                                Environment.Exit(101)
                                Return False
                            Else
                                cnt += 2
                                Continue While
                            End If
                        End If
                    Catch ex As Threading.AbandonedMutexException
                    Catch ex As Exception
                        IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .InitializeSingleInstance" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application",, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
                    End Try
                    ' Reached after a successful wait or after either catch. A non-abandoned
                    ' exception is logged, yet the function still returns True.
                    Exit While
                End While
            Else
                Environment.Exit(100)
                Return False
            End If
        End If
        Return True
    End Function

    Private Sub _in_DataArrived(Data() As Byte) Handles _in.DataArrived
        Try
            ' FZ.Thaw receives the raw slot bytes and its result is used as a Method. A failure
            ' here or in queueing is logged, and the message is dropped without a reply.
            Dim m As Method = FZ.Thaw(Data)
            AddMethodToQueue(m)
        Catch ex As Exception
            IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: ._in_DataArrived" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application",, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
        End Try
    End Sub

    Private Sub AddMethodToQueue(m As Method)
        ' Methods flagged ImmediateExecution run on the mailslot's event thread and bypass the
        ' queues, so they are not delayed behind long-running work.
        If m.ImmediateExecution = True Then
            DoMethod(m)
            Exit Sub
        End If

        ' Picks the queue with the smallest Count; on a tie the earlier queue wins. For example,
        ' counts 3, 1, 1 choose the second queue. Counts are read without taking the queue locks,
        ' so the choice reflects a moment's snapshot.
        Dim queue As Queue(Of Method) = _methodQueues.Aggregate(Function(_1, _2) If(_2.Count < _1.Count, _2, _1))
        SyncLock queue
            queue.Enqueue(m)
            ' Pulse wakes the processor if it is parked in Monitor.Wait on this queue. If it is
            ' busy draining, the new item is picked up by its inner loop.
            Threading.Monitor.Pulse(queue)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Worker loop for one queue. The queue lock is held while methods execute, so enqueuing to
    ''' this queue blocks until the current DoMethod returns. Monitor.Wait releases the lock while
    ''' the thread is idle.
    ''' </summary>
    Private Sub MethodQueueProcessor(queue As Queue(Of Method))
        Threading.Thread.Sleep(100)
        While _exiting = False
            SyncLock queue
                Do While queue.Count <> 0
                    Try
                        Dim m As Method = queue.Dequeue
                        ' Exceptions are swallowed so that one bad method cannot end the worker
                        ' thread. DoMethod already turns most failures into a 500 reply.
                        DoMethod(m)
                    Catch ex As Exception

                    End Try
                Loop

                ' Checked after draining and before waiting. The Nothing items that ShutdownProxy
                ' enqueues wake the thread, DoMethod ignores them, and the thread exits here once
                ' Main has set _exiting.
                If _exiting = True Then Exit Sub
                Threading.Monitor.Wait(queue)
            End SyncLock
        End While
    End Sub

    ''' <summary>
    ''' Executes one Method and sends at most one reply. Each case either fills resp or leaves it
    ''' Nothing, and a Nothing resp means no reply is written. Any exception from a case becomes a
    ''' Return with status 500 that carries the exception.
    ''' </summary>
    Private Sub DoMethod(m As Method)
        If m Is Nothing Then Exit Sub

        Dim resp As [Return] = Nothing

        Try
            Select Case m.Method
                Case Method.Methods.ClientConnect
                    ' The outbound slot is named by the bare instance ID, unlike the inbound slot,
                    ' which carries the prefix.
                    _out = New MailSlotWriter(CType(MSOLInstanceID, SlotName), 0)
                    Dim monitorThread As New Threading.Thread(Sub()
                                                                  While _exiting = False
                                                                      ' Watches the caller's slot every two seconds. When
                                                                      ' it is missing, it rechecks ten times at 100 ms
                                                                      ' intervals. The For loop leaves i at 11 only when
                                                                      ' all ten checks fail, so after about one second
                                                                      ' without the slot the whole proxy is shut down.
                                                                      If _out.SlotExists = False Then
                                                                          Dim i As Integer = 0
                                                                          For i = 1 To 10
                                                                              If _out.SlotExists = True Then Exit For
                                                                              Threading.Thread.Sleep(100)
                                                                          Next
                                                                          If i > 10 Then
                                                                              ShutdownProxy()
                                                                              Exit Sub
                                                                          End If
                                                                          Threading.Thread.Sleep(1000)
                                                                      End If
                                                                      Threading.Thread.Sleep(2000)
                                                                  End While
                                                              End Sub)
                    monitorThread.IsBackground = True
                    monitorThread.Name = "ProxyHostMonitor"
                    monitorThread.Start()
                    monitorThread = Nothing
                    ' Uses MSOLInstanceGUID as the session ID because no PowerShell session exists
                    ' yet at connect time.
                    resp = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, MSOLInstanceGUID, CType(True, TypelessObject))

                Case Method.Methods.DoVoid

                Case Method.Methods.DoReturn

                Case Method.Methods.PSGraphExe

                Case Method.Methods.PSGraphSource

                Case Method.Methods.SendFile

                Case Method.Methods.StartPSGraphExeListener

                Case Method.Methods.SetVariable
                    ' MethodParameters must be a dictionary holding "varname" and "value". A
                    ' missing key throws, which becomes a 500 reply through the outer catch.
                    Dim res As Boolean = _ps.SetVariable(CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString, CType(m.MethodParameters, Dictionary(Of String, Object))("value"))
                    resp = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, CType(res, TypelessObject))

                Case Method.Methods.GetVariable
                    Dim res As Object = _ps.GetVariable(CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString, CType(m.MethodParameters, Dictionary(Of String, Object))("default"))
                    ' A Nothing result produces a 200 reply with no type and no value, rather than
                    ' an error.
                    If res Is Nothing Then
                        resp = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
                    Else
                        resp = New [Return](res.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, New CoreType(res.GetType, res))
                    End If

                Case Method.Methods.ClearVariables
                    ' The individual ClearVariable results are ignored, and the reply always
                    ' reports True once the loop completes.
                    For Each varname As String In CType(CType(m.MethodParameters, Dictionary(Of String, Object))("varnames"), String())
                        Dim res As Boolean = _ps.ClearVariable(varname)
                    Next
                    resp = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, CType(True, TypelessObject))

                Case Method.Methods.ClearVariable
                    Dim result As Boolean = _ps.ClearVariable(CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString)
                    resp = New [Return](result.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, CType(result, TypelessObject))

                Case Method.Methods.RemoveVariable
                    Dim result As Boolean = _ps.RemoveVariable(CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString)
                    resp = New [Return](result.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, CType(result, TypelessObject))

                Case Method.Methods.ConnectExchangePowershell
                    ' A ready session is closed before it is replaced, so at most one session is
                    ' open per process. The reply carries the new SessionID that later calls
                    ' should use.
                    If _ps IsNot Nothing AndAlso _ps.Ready = True Then _ps.CloseSession()
                    _ps = New MSOLPowershellProxy(m.CallerID)
                    _ps.ConnectMSOLPowershell(CType(m.MethodParameters, Dictionary(Of String, Object))("username"), CType(m.MethodParameters, Dictionary(Of String, Object))("password"))
                    resp = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, _ps.SessionID, CType("New Office365 Exchange Powershell created.", TypelessObject))

                Case Method.Methods.ConnectedExchange

                Case Method.Methods.CloseExchangeSession
                    If _ps.Ready = True Then
                        Try
                            _ps.CloseSession()
                            resp = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, CType("Session was closed", TypelessObject))
                        Catch ex As Exception
                            IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .DoMethod" & vbCrLf & vbTab & ex.Message & vbCrLf & vbCrLf & vbCrLf)
                            resp = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, TypelessObject))
                        End Try
                    End If
                    ' Runs whether or not a session was open, so closing the session also ends
                    ' this proxy process once the reply is sent.
                    ShutdownProxy()

                Case Method.Methods.CloseAllExchangeSessions
                    ShutdownProxy()

                Case Method.Methods.PasteFile

                Case Method.Methods.RunMSOLPowershellScript
                    DoRunMSOLPowershellScript(m, resp)

            End Select
        Catch ex As Exception
            IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .DoMethod" & vbCrLf & vbTab & ex.ToString & vbCrLf & vbCrLf & vbCrLf)
            resp = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, TypelessObject))
        End Try

        If resp IsNot Nothing Then
            Try
                ' Relies on a conversion from [Return] to Byte(). Empty output is only logged, and
                ' the write below is still attempted.
                Dim respData As Byte() = resp
                If respData Is Nothing OrElse respData.Length = 0 Then IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .DoMethod" & vbCrLf & vbTab & "Failed to convert object returned powershell result before sending back to caller. Object details are: " & vbCrLf & resp.ToString & vbCrLf & vbCrLf & vbCrLf)
                If _out.WriteData(respData, False) = False Then IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .DoMethod" & vbCrLf & vbTab & "Failed to send the returned powershell response back to the caller." & vbCrLf & vbCrLf & vbCrLf)
            Catch ex As Exception
                IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .ClientConnect" & vbCrLf & vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application",, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            End Try
        Else
            ' No reply was built. If the caller asked for returned properties, the missing value
            ' is logged because the caller will receive nothing.
            If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("returnproperties") = True AndAlso CType(m.MethodParameters, Dictionary(Of String, Object))("returnproperties") = True Then
                IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", Now.ToString("s") & ":: " & Process.GetCurrentProcess.ProcessName & " - Current Method: .DoMethod" & vbCrLf & vbTab & "Powershell did not return a value when one was expected." & vbCrLf & vbCrLf & vbCrLf)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Wakes Main so it can set _exiting. The 100 ms pause gives Main time to do that before the
    ''' Nothing items wake each processor. Monitor locks are reentrant, so a call from a worker that
    ''' already holds its own queue's lock does not block on that queue.
    ''' </summary>
    Private Sub ShutdownProxy()
        SyncLock _exitLocker
            Threading.Monitor.Pulse(_exitLocker)
        End SyncLock

        Threading.Thread.Sleep(100)
        For Each q As Queue(Of Method) In _methodQueues
            SyncLock q
                q.Enqueue(Nothing)
                Threading.Monitor.Pulse(q)
            End SyncLock
        Next
    End Sub

    ''' <summary>
    ''' Needs a ready session. The "cmdlets" entry is passed whole and also cast to CmdLets to
    ''' supply its PipeCommands; the result is shaped by SetReturnValue.
    ''' </summary>
    Private Sub DoRunMSOLPowershellCmdlets(m As Method, ByRef ret As [Return])
        If _ps.Ready = True Then
            Dim result As Collection(Of PSObject) = _ps.CallCmdlets(CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets"), CType(CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets"), CmdLets).PipeCommands)
            SetReturnValue(m, result, ret)
        Else
            Throw New Management.Automation.SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    ''' <summary>
    ''' Same session rule as the plural form, with a single "cmdlet" entry passed to CallCmdlet.
    ''' </summary>
    Private Sub DoRunMSOLPowershellCmdlet(m As Method, ByRef ret As [Return])
        If _ps.Ready = True Then
            Dim result As Collection(Of PSObject) = _ps.CallCmdlet(CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlet"))
            SetReturnValue(m, result, ret)
        Else
            Throw New Management.Automation.SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    Private Sub DoRunMSOLPowershellScript(m As Method, ByRef ret As [Return])
        ' Without a ready session this throws SessionStateException, and DoMethod's catch turns it
        ' into a 500 reply.
        If _ps.Ready = True Then
            Try
                Dim result As Collection(Of PSObject) = _ps.CallScript(CType(m.MethodParameters, Dictionary(Of String, Object))("script"))
                Try
                    ' A failure while shaping the result is logged with the script text and turned
                    ' into a 500 reply here, so the script's output is lost but the caller still
                    ' gets an answer.
                    SetReturnValue(m, result, ret)
                Catch ex As Exception
                    IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\MSOLScriptExceptions.txt", String.Format("{0:s}:: {1} - Current Method: .DoRunMSOLPowershellScript{2}{3}{4}{5}{6}{7}{8}{9}{10}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, CType(m.MethodParameters, Dictionary(Of String, Object))("script")?.ToString.Replace(vbCrLf, vbCrLf & vbTab), vbCrLf, vbTab, ex.ToString.Replace(vbCrLf, vbCrLf & vbTab), vbCrLf, vbCrLf, vbCrLf))
                    ret = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(ex, TypelessObject))
                End Try
            Catch ex As Exception
                IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\MSOLScriptExceptions.txt", String.Format("{0:s}:: {1} - Current Method: .DoRunMSOLPowershellScript{2}{3}{4}{5}{6}{7}{8}{9}{10}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, CType(m.MethodParameters, Dictionary(Of String, Object))("script")?.ToString.Replace(vbCrLf, vbCrLf & vbTab), vbCrLf, vbTab, ex.ToString.Replace(vbCrLf, vbCrLf & vbTab), vbCrLf, vbCrLf, vbCrLf))
                ' Script failures are logged to MSOLScriptExceptions.txt, with every script line
                ' indented by a tab, and then rethrown so that DoMethod builds the 500 reply.
                Throw
            End Try
        Else
            Throw New Management.Automation.SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    ''' <summary>
    ''' Fills ret from PowerShell output only when the "returnproperties" parameter is present and
    ''' True. In every other path ret becomes an empty 200 reply, so the caller is always answered.
    ''' </summary>
    Private Sub SetReturnValue(m As Method, result As Collection(Of PSObject), ByRef ret As [Return])
        If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("returnproperties") = True AndAlso CType(m.MethodParameters, Dictionary(Of String, Object))("returnproperties") = True Then
            If result Is Nothing Then
                IO.File.AppendAllText(IO.Path.GetDirectoryName(Process.GetCurrentProcess.MainModule.FileName) & "\UnhandledExceptions.txt", String.Format("{0:s}:: {1} - Current Method: .SetReturnValue{2}{3}{4}{5}{6}A value was requested to be returned by the script call, but no value was received.{7}{8}{9}", Now, Process.GetCurrentProcess.ProcessName, vbCrLf, vbTab, CType(m.MethodParameters, Dictionary(Of String, Object))("script"), vbCrLf, vbTab, vbCrLf, vbCrLf, vbCrLf))
                ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
                Exit Sub
            End If

            ' Defaults to an empty case-insensitive set. When "propstoget" is supplied, that set
            ' replaces it as-is, including its own comparer.
            Dim propstoget As HashSet(Of String) = New HashSet(Of String)(System.StringComparer.OrdinalIgnoreCase)
            If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("propstoget") Then propstoget = CType(m.MethodParameters, Dictionary(Of String, Object))("propstoget")
            ' An empty result collection is answered with an empty reply rather than passed to
            ' CreateFromPSObjects.
            If result.Count > 0 Then
                Dim obj As TypelessObject = TypelessObject.CreateFromPSObjects(result, propstoget)
                If obj Is Nothing Then
                    ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
                Else
                    ret = New [Return](obj.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, obj)
                End If
            Else
                ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
            End If
        Else
            ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
        End If
    End Sub

End Module
