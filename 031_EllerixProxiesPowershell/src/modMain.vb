Imports FZ
Imports System.Management.Automation
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading

Module modMain
    ''' <summary>
    ''' Named mutex created by InitializeSingleInstance; it is kept in a module field so the
    ''' ownership taken at startup stays referenced until the process exits.
    ''' </summary>
    Private _mx As Threading.Mutex

    ''' <summary>
    ''' Inbound mailslot reader; every client request arrives through its DataArrived event, which
    ''' is handled by _in_DataArrived.
    ''' </summary>
    Private WithEvents _in As CommonClasses.MailSlots.MailSlotReader
    ''' <summary>
    ''' Name of the inbound slot that clients write Method requests to; SetupInboundMailslot opens
    ''' the reader on it.
    ''' </summary>
    Public Const PowershellProxySlotName As String = "Powershell.Proxy.SlotIn.v1.0.0.0"
    ''' <summary>The mutex used to enforce a single instance of this proxy</summary>
    Public Const MutexName As String = "Powershell-Proxy-Mutex-v1.0.0.0"
    ''' <summary>
    ''' Folder holding the current log; a LogPath configuration request changes it.
    ''' </summary>
    Private _logsPath As String
    ''' <summary>
    ''' The listener every log line in this module is written through directly; a log path change
    ''' replaces it as a whole.
    ''' </summary>
    Private _traceLog As System.Diagnostics.XmlWriterTraceListener
    Private _logFile As String
    ''' <summary>
    ''' ShutdownProxy sets this first; the exception handlers, queue processors, CheckCallers and
    ''' MonitorCallers test it to stop logging and to end their loops.
    ''' </summary>
    Private _shuttingDown As Boolean
    ''' <summary>
    ''' Declared without a type, so it holds an Object; the tray toggle flips it, and while it is
    ''' True the two script-running cases in DoMethod log the script text before running it.
    ''' </summary>
    Private _cmdletLoggingEnabled
    ''' <summary>
    ''' Assembly names sent by the most recent new Connect; each newly connecting caller replaces
    ''' the whole set.
    ''' </summary>
    Private _acceptedAssemblies As HashSet(Of String)

    ''' <summary>
    ''' One reply writer per caller, keyed by CallerID; a caller with no entry here gets no replies,
    ''' and apart from Connect its methods are not run.
    ''' </summary>
    Private _outs As New Dictionary(Of Guid, CommonClasses.MailSlots.MailSlotWriter)
    ''' <summary>
    ''' Main holds this lock through startup and releases it in Monitor.Wait; ShutdownProxy pulses
    ''' it to let main finish.
    ''' </summary>
    Private ReadOnly _exitLocker As New Object
    ''' <summary>
    ''' Main sets this after it is woken; queue processors leave their loop when they see it.
    ''' </summary>
    Private _exiting As Boolean = False
    ''' <summary>
    ''' Work queues, one per processor thread at the same index in _queueProcessors; each queue
    ''' object is also the monitor its own thread waits on.
    ''' </summary>
    Private _methodQueues As New List(Of Queue(Of Method))
    Private _queueProcessors As New List(Of Thread)
    ''' <summary>
    ''' The tray thread signals this once the tray context and its shutdown handler exist; main
    ''' waits on it before opening the inbound slot.
    ''' </summary>
    Private _trayIconEvent As ManualResetEvent

    Private WithEvents _trayIcon As TrayAppContext
    ''' <summary>
    ''' CallerID → username → Exchange session. When a caller connects as a user another caller
    ''' already holds, it is given that caller's very same inner dictionary, so both callers see
    ''' each other's later entries.
    ''' </summary>
    Private _exchPS As New Dictionary(Of Guid, Dictionary(Of String, ExchangePowershellProxy))
    ''' <summary>
    ''' Every Exchange session by SessionID; close, variable and script requests find their session
    ''' here and not through the caller.
    ''' </summary>
    Private _expsSessions As New Dictionary(Of Guid, ExchangePowershellProxy)
    ''' <summary>
    ''' CallerID → username → MSOL worker client; inner dictionaries are shared between callers in
    ''' the same way as in _exchPS.
    ''' </summary>
    Private _msolPS As New Dictionary(Of Guid, Dictionary(Of String, MSOLProxyClient))
    ''' <summary>
    ''' Every MSOL worker client by SessionID.
    ''' </summary>
    Private _msolpsSessions As New Dictionary(Of Guid, MSOLProxyClient)

    ''' <summary>
    ''' Callers that have disconnected; DoMethod drops their methods and sends them no replies.
    ''' </summary>
    Private _disconnectedCallers As New HashSet(Of Guid)

    ''' <summary>
    ''' A ThreadStatic field's initializer runs only once, on the thread that first initializes the
    ''' module, so every other thread sees Nothing here and the property below builds that thread's
    ''' own cache on first use.
    ''' </summary>
    <ThreadStatic>
    Private _TraceCache As New TraceEventCache
    Private ReadOnly Property TraceCache As TraceEventCache
        Get
            ' On a thread's first use the module's activity ID is copied into that thread's
            ' correlation manager before its cache is built, so its log entries carry the same
            ' activity ID as startup.
            If _TraceCache Is Nothing Then
                Trace.CorrelationManager.ActivityId = _traceActivityID
                _TraceCache = New TraceEventCache
            End If
            Return _TraceCache
        End Get
    End Property
    ''' <summary>Keeps track of the CallerID and HostProcessIDs used to connect to this class' methods</summary>
    Private _callerPIDs As New Dictionary(Of Guid, Integer)
    ''' <summary>
    ''' Activity ID whose text form shows the clock. Each decimal value is read as hexadecimal
    ''' through Val("&amp;H..."), so hour 13 becomes 0x13 and prints as "13". The year fills the
    ''' first group, and month and day fill the next two as plain numbers, so month 11 prints as
    ''' "000b". Hour, minute and second land in bytes 1, 2 and 3 of the 8-byte little-endian Long,
    ''' and 8 bytes is what this Guid constructor needs as its last argument.
    ''' </summary>
    Private _traceActivityID As New System.Guid(CInt(Val("&H" & Now.Year.ToString)),
                                                CShort(Now.Month),
                                                CShort(Now.Day),
                                                BitConverter.GetBytes(
                                                    (CLng(Val("&H" & CType(Now.Hour, String))) << 8) Or
                                                    (CLng(Val("&H" & CType(Now.Minute, String))) << 16) Or
                                                    (CLng(Val("&H" & CType(Now.Second, String))) << 24)))
    ''' <summary>
    ''' True after a ConfigureProxy request sets LogLevel to debug or to Verbose; it adds a log line
    ''' for each arriving method and each return.
    ''' </summary>
    Private _traceLevelDebug As Boolean = False
    ''' <summary>
    ''' Limit for one MSOL worker call in DoMethodCall; at startup it is replaced by the registry
    ''' value, which defaults to 300 when absent.
    ''' </summary>
    Private _msolCallTimeoutSeconds As Integer = 600
    Private ReadOnly _trayIconStartupLocker As New Object
    ''' <summary>
    ''' Held by every session connect, close and status case in DoMethod, so each check and the
    ''' dictionary updates that follow it happen as one step.
    ''' </summary>
    Private ReadOnly _sessionLocker As New Object

    <STAThread>
    Sub main()
        FZ.IgnoredTypeNames.Add("System.Runtime.Serialization.SafeSerializationManager")
        ' Logs go next to the executable until a LogPath request moves them.
        _logsPath = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath)
        _logFile = _logsPath & "\ProxyLog.svclog"
        ' An existing log is kept by renaming it after its last write time: ProxyLog.svclog
        ' becomes ProxyLog.<time>.svclog. The colons of the sortable "s" format are turned into
        ' dots because colons are not allowed in file names. A failed rename is ignored.
        If IO.File.Exists(_logFile) Then
            Try
                IO.File.Move(_logFile,
                             IO.Path.ChangeExtension(_logFile, IO.File.GetLastWriteTime(_logFile).ToString("s").Replace(":", ".") & ".svclog"))
            Catch ex As Exception
                'Do nothing
            End Try
        End If
        Dim proxyKey As Microsoft.Win32.RegistryKey
        ' CreateSubKey opens the key and creates it if it is absent.
        proxyKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Ellerix\PowershellProxy", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        If proxyKey IsNot Nothing Then
            ' A missing value reads as 300 and is written straight back, so the setting is present
            ' in the registry for editing. The stored value must convert to an Integer, or CInt
            ' throws during startup.
            _msolCallTimeoutSeconds = CInt(proxyKey.GetValue("MSOLCallTimeoutSeconds", 300))
            proxyKey.SetValue("MSOLCallTimeoutSeconds", _msolCallTimeoutSeconds)
        End If
        ' The global lock serializes listener writes from the many threads here, and AutoFlush
        ' below makes each entry reach the file at once.
        Trace.UseGlobalLock = True
        ' Writes XML trace records to ProxyLog.svclog under the source name "PowershellProxy".
        _traceLog = New System.Diagnostics.XmlWriterTraceListener(_logFile, "PowershellProxy")
        _traceLog.TraceOutputOptions =
            TraceOptions.DateTime Or
            TraceOptions.LogicalOperationStack
        Trace.AutoFlush = True
        ' The same clock-derived ID scheme as _traceActivityID, computed again for the main
        ' thread.
        Trace.CorrelationManager.ActivityId = New System.Guid(CInt(Val("&H" & Now.Year.ToString)),
                                                              CShort(Now.Month),
                                                              CShort(Now.Day),
                                                              BitConverter.GetBytes(
                                                                  (CLng(Val("&H" & CType(Now.Hour, String))) << 8) Or
                                                                  (CLng(Val("&H" & CType(Now.Minute, String))) << 16) Or
                                                                  (CLng(Val("&H" & CType(Now.Second, String))) << 24)))
        ' Startup entries carry the "Proxy Startup" logical operation until StopLogicalOperation
        ' runs after the caller monitor has started.
        Trace.CorrelationManager.StartLogicalOperation("Proxy Startup")
        Trace.Listeners.Add(_traceLog)
        ' The Start event carries the current local time as its message.
        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Start, 0, Microsoft.VisualBasic.Now.ToString("ddd, TORRADOR dd, yyyy hh:mm:ss.ffff tt"))
        _traceLog.Flush()
        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Powershell proxy starts")
        ' Any unhandled exception is logged, unless a shutdown is under way, and ends the process
        ' with exit code 99.
        AddHandler AppDomain.CurrentDomain.UnhandledException,
                   Sub(s As Object, e As UnhandledExceptionEventArgs)
                       If Not _shuttingDown Then
                           _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, e.ExceptionObject.ToString)
                       End If
                       Thread.CurrentThread.IsBackground = True
                       System.Environment.Exit(99)
                   End Sub
        ' Exceptions on Windows Forms threads are only logged here; nothing exits.
        AddHandler Windows.Forms.Application.ThreadException,
                   Sub(s As Object, e As Threading.ThreadExceptionEventArgs)
                       If Not _shuttingDown Then
                           _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, e.Exception.ToString)
                       End If
                   End Sub

        ' Main holds _exitLocker from here until Monitor.Wait releases it. A ShutdownProxy
        ' arriving during startup therefore blocks at its own SyncLock, and its Pulse cannot
        ' happen before main is waiting.
        SyncLock _exitLocker
            ' A second instance either waits for the first to release the mutex, or the process
            ' exits inside InitializeSingleInstance.
            If Not InitializeSingleInstance() Then Return

            ' Must exist before the tray thread starts, because StartTrayIcon sets it.
            _trayIconEvent = New ManualResetEvent(False)
            'Starting the tray icon needs to be done on a thread that handles windows messages so that it can process right-mouse actions and close, etc.
            If Environment.UserInteractive Then
                ' The tray needs its own thread running a Windows Forms message loop; as a
                ' background thread it does not keep the process alive. Non-interactive runs get
                ' no tray, so _trayIcon stays Nothing.
                With New Thread(AddressOf StartTrayIcon)
                    .IsBackground = True
                    .Name = "TrayIconMessagePump"
                    .Start()
                End With
            End If
            Call Threading.Thread.Sleep(100)
            ' Queues are built before the inbound slot opens, because AddMethodToQueue picks among
            ' them with Aggregate, which throws on an empty list.
            If Not SetupMethodQueues() Then Return
            ' Waits until the tray context exists, so its events are wired before any request can
            ' arrive; only interactive runs wait, because only they start the tray thread.
            If Environment.UserInteractive Then _trayIconEvent.WaitOne()
            ' Opening the inbound slot is the last step; from here on, requests can arrive and
            ' run.
            If Not SetupInboundMailslot() Then Return

            'At this point, the proxy is fully functional and be likely will not exit
            With New Thread(AddressOf MonitorCallers)
                ' The caller monitor is a background thread that checks every 10 seconds for
                ' callers whose process or reply slot has gone.
                .IsBackground = True
                .Name = "CallerChecker"
                .Start()
            End With
            'Ensuring the PowerShell automation assembly is present in the application directory
            Try
                ' The System.Management.Automation assembly that PSObject was loaded from is
                ' copied into the application base folder when no file of that name is there; any
                ' failure is ignored.
                Dim filename As String = GetType(PSObject).Assembly.Location
                If Not IO.File.Exists(AppDomain.CurrentDomain.SetupInformation.ApplicationBase & IO.Path.GetFileName(filename)) Then
                    IO.File.Copy(filename, AppDomain.CurrentDomain.SetupInformation.ApplicationBase & IO.Path.GetFileName(filename))
                End If
            Catch ex As Exception
            End Try
            Trace.CorrelationManager.StopLogicalOperation()

            ' Monitor.Wait releases _exitLocker and blocks until ShutdownProxy pulses it.
            Threading.Monitor.Wait(_exitLocker)
            _exiting = True
            'Wait for the method queue processor threads to stop
            While _queueProcessors.Any(Function(__) (__.ThreadState And Not Threading.ThreadState.Background) = Threading.ThreadState.Running)
                System.Threading.Thread.Sleep(100)
            End While
            ' Environment.Exit ends the process together with its background threads.
            System.Environment.Exit(0)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs CheckCallers every 10 seconds until a shutdown begins.
    ''' </summary>
    Private Sub MonitorCallers()
        While Not _shuttingDown
            CheckCallers()
            Call System.Threading.Thread.Sleep(10000)
        End While
    End Sub

    ''' <summary>
    ''' The number of queues bounds how many queued methods can run at the same time; a failure is
    ''' logged and makes main return, ending startup.
    ''' </summary>
    Private Function SetupMethodQueues() As Boolean
        Try
            'Setting up class-level queues and threads.
            'Since this class will be providing services to clients, the number of queues will determine how many (nearly) simultaneous services can execute at once
            Dim MethodQueueCount As Integer = 2
            ' "/methodqueues=N" on the command line, in any letter case, sets the count. Only the
            ' first two digits are read, so "/methodqueues=123" gives 12 queues.
            If Regex.IsMatch(Command, "/methodqueues=[0-9]{1,2}", RegexOptions.IgnoreCase) Then
                MethodQueueCount = Integer.Parse(Regex.Match(Command, "/methodqueues=([0-9]{1,2})", RegexOptions.IgnoreCase).Groups(1).Value)
            End If
            For iQueue As Integer = 1 To MethodQueueCount
                Dim Messages As New Queue(Of Method)
                _methodQueues.Add(Messages)
                ' Messages is declared inside the loop, so each lambda captures its own queue and
                ' not the last one created.
                Dim queueThread As New Thread(Sub() MethodQueueProcessor(Messages))
                queueThread.Name = "Method Queue Processor #" & iQueue
                queueThread.IsBackground = True
                queueThread.Start()
                _queueProcessors.Add(queueThread)
            Next
        Catch ex As Exception
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            Return False
        End Try
        Return True
    End Function

    Private Function SetupInboundMailslot() As Boolean
        Try
            ' Reader on the fixed inbound slot name; Start begins raising DataArrived for incoming
            ' data.
            _in = New CommonClasses.MailSlots.MailSlotReader(New CommonClasses.MailSlots.SlotName(PowershellProxySlotName))
            _in.Start()
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Inbound mailslot created and listening")
        Catch ex As Exception
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            ' Failures also go to UnhandledExceptions.txt beside the executable, with a timestamp,
            ' the process name, the message and the stack trace after a case-insensitive text
            ' replacement.
            IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\UnhandledExceptions.txt",
                                  Now.ToString("s") &
                                  ":: " &
                                  System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                  " - Current Method: .SetupInboundMailslot" & vbCrLf &
                                  vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Returns True when this process owns the named mutex; the other outcomes end the process with
    ''' exit code 100 or 101.
    ''' </summary>
    Private Function InitializeSingleInstance() As Boolean
        Dim createdNew As Boolean = False
        ' Requests initial ownership. createdNew comes back False when another process already has
        ' the mutex, and in that case this process does not own it.
        _mx = New Threading.Mutex(True, MutexName, createdNew)
        'This process should wait until the previous version of this process has ended
        If Not createdNew Then
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Warning, 0, "Another instance of the proxy exists...")
            ' IndexOf returns 0 only when the command line begins with "/waitclose". Every other
            ' command line takes this waiting path, while that one goes to the Else branch and
            ' exits with code 100.
            If Command.IndexOf("/waitclose") <> 0 Then
                'This is a newer version of the proxy and switching it will require a kill of the older version before messages will be accepted
                Dim Timeout As Integer = 30
                Dim ElapsedSeconds As Integer = 0
                ' "/waittimeout=N" with up to three digits replaces the 30-second default.
                If Regex.IsMatch(Command, "/waittimeout=[0-9]{1,3}", RegexOptions.IgnoreCase) Then
                    Timeout = Integer.Parse(Regex.Match(Command, "/waittimeout=(?<timeout>[0-9]{1,3})", RegexOptions.IgnoreCase).Groups("timeout").Value)
                End If
                ' Each pass waits up to 2 seconds for the other instance to release the mutex,
                ' then adds 2 to ElapsedSeconds. With the default 30, the check first succeeds on
                ' the 16th timed-out wait, about 32 seconds in, and the process exits with code
                ' 101.
                Do
                    Try
                        ' Acquiring the mutex means the earlier instance released it, and this
                        ' process now owns it.
                        If _mx.WaitOne(2000) Then
                            Exit Try
                        Else
                            If ElapsedSeconds >= Timeout Then
                                _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, "Previous instance of proxy did not shutdown.  Current instance will now exit.")
                                Environment.Exit(101)
                                Return False
                            Else
                                ElapsedSeconds += 2
                                Continue Do
                            End If
                        End If
                    Catch ex As Threading.AbandonedMutexException
                    Catch ex As Exception
                        ' An abandoned mutex, whose owner ended without releasing it, still hands
                        ' ownership to this thread, so that case passes silently. Other errors are
                        ' logged. In both cases startup continues.
                        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                    End Try
                    ' Any outcome other than a timed-out wait leaves the loop.
                    Exit Do
                Loop
            Else
                Environment.Exit(100)
                Return False
            End If
        End If
        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Single instance check succeeded")
        Return True
    End Function

    ''' <summary>
    ''' Runs on the TrayIconMessagePump thread and does not return until the tray's message loop
    ''' ends.
    ''' </summary>
    Private Sub StartTrayIcon()
        _trayIcon = New TrayAppContext
        ' While any recorded caller process is still running, the handler sets ignore to True
        ' instead of shutting down.
        AddHandler _trayIcon.ShutdownRequested,
                   Sub(ByRef ignore As Boolean)
                       If _callerPIDs.Count = 0 Then
                           ShutdownProxy()
                       Else
                           Dim ConnectionCount As Integer = _callerPIDs.Count
                           ' Each recorded caller whose process can no longer be found
                           ' (GetProcessById throws) or has exited is subtracted. For example, 3
                           ' recorded callers with one gone leave 2, and the message box refuses
                           ' the shutdown.
                           For Each Connection As KeyValuePair(Of Guid, Integer) In _callerPIDs.ToArray
                               Try
                                   Dim p As Process = Process.GetProcessById(Connection.Value)
                                   If p Is Nothing OrElse p.HasExited Then
                                       ConnectionCount -= 1
                                   End If
                               Catch ex As Exception
                                   ConnectionCount -= 1
                               End Try
                           Next
                           ' A nonzero count converts to True.
                           If ConnectionCount Then
                               MsgBox("There are " & ConnectionCount & " connections to the proxy at the moment.  Cannot shutdown while there are active connections.")
                               ignore = True
                           Else
                               ShutdownProxy()
                           End If
                       End If
                   End Sub
        ' Signals main only after the handler is attached, then enters the message loop.
        _trayIconEvent.Set()
        ' Run application with context
        Windows.Forms.Application.Run(_trayIcon)
    End Sub

    ''' <summary>
    ''' The icon turns green when a request arrives, and DoMethod turns it gray once the request is
    ''' handled.
    ''' </summary>
    Private Sub _in_DataArrived(ByVal Data As Byte()) Handles _in.DataArrived
        Try
            _trayIcon?.SetIconGreen()
            ' Thaw turns the received bytes back into a Method.
            Dim m As Method = Thaw(Data)
            ' Now add the method to our processing queue
            AddMethodToQueue(m)
            If _traceLevelDebug Then _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "New method arrived: " & m.Method.ToString & "; MethodID: " & m.MethodID.ToString)
        Catch ex As Exception
            ' A request that cannot be decoded or queued is logged to the trace and to
            ' UnhandledExceptions.txt.
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\UnhandledExceptions.txt",
                                  Now.ToString("s") &
                                  ":: " &
                                  System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                  " - Current Method: ._in_DataArrived" & vbCrLf &
                                  vbTab & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", 1, -1, CompareMethod.Text) & vbCrLf & vbCrLf)
        End Try
    End Sub

    Private Sub AddMethodToQueue(ByVal m As Method)
        ' Methods flagged ImmediateExecution run at once on the calling thread and skip the
        ' queues.
        If m.ImmediateExecution Then
            DoMethod(m)
            Return
        End If
        'Find the queue with the fewest number of items and add our method to it
        Dim shortestQueue As Queue(Of Method) = _methodQueues.Aggregate(Function(shortest, candidate) If(candidate.Count < shortest.Count, candidate, shortest))
        ' Enqueue and Pulse happen under the queue's lock, the same lock its processor waits on,
        ' so a waiting processor wakes to find the item.
        SyncLock shortestQueue
            shortestQueue.Enqueue(m)
            System.Threading.Monitor.Pulse(shortestQueue)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Body of each processor thread: it drains its queue, then waits on it until AddMethodToQueue
    ''' or ShutdownProxy pulses.
    ''' </summary>
    Private Sub MethodQueueProcessor(ByVal queue As Queue(Of Method))
        ' Wait for messages to come
        System.Threading.Thread.Sleep(100)
        Do Until _exiting
            ' Count is used as a Boolean, so the inner loop runs while the queue is non-empty.
            Do While queue.Count
                Try
                    Dim m As Method
                    SyncLock queue
                        ' Dequeue is locked because AddMethodToQueue enqueues from another thread.
                        m = queue.Dequeue
                    End SyncLock
                    ' A Nothing entry, the wake-up item that ShutdownProxy enqueues, makes
                    ' DoMethod return at once.
                    DoMethod(m)
                Catch ex As Exception
                    ' Once a shutdown has begun, a failure ends the thread instead of being
                    ' logged.
                    If _shuttingDown Then Return
                    _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                End Try
            Loop
            If _exiting Then Return
            If _shuttingDown Then Return
            SyncLock queue
                ' Monitor.Wait releases the queue lock while waiting and retakes it when pulsed.
                Monitor.Wait(queue)
            End SyncLock
        Loop
    End Sub

#Region "Local Methods"

    ''' <summary>
    ''' Applies each entry of the request's parameter dictionary. The keys LogLevel and LogPath are
    ''' matched ignoring case and other keys are passed over; the reply left in ret comes from the
    ''' last entry that set one.
    ''' </summary>
    Public Sub DoSetProxyConfig(ByVal method As Method, ByRef ret As [Return])
        For Each cfg As KeyValuePair(Of String, Object) In CType(method.MethodParameters, Dictionary(Of String, Object))
            ' The strings "debug" and "normal" are matched exactly, so case matters, and any other
            ' string leaves ret unchanged. A TraceLevel or Integer turns debug on only for
            ' Verbose, so 4 means debug and 3 means normal. Any other value type sets normal.
            If cfg.Key.Equals("LogLevel", StringComparison.OrdinalIgnoreCase) Then
                If TypeOf (cfg.Value) Is String Then
                    If cfg.Value.ToString.Equals("debug") Then
                        _traceLevelDebug = True
                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to DEBUG.")
                    ElseIf cfg.Value.ToString.Equals("normal") Then
                        _traceLevelDebug = False
                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                    End If
                ElseIf TypeOf cfg.Value Is TraceLevel OrElse TypeOf (cfg.Value) Is Integer Then
                    Select Case CType(cfg.Value, TraceLevel)
                        Case TraceLevel.Verbose
                            _traceLevelDebug = True
                            ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to DEBUG.")
                        Case Else
                            _traceLevelDebug = False
                            ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                    End Select
                Else
                    _traceLevelDebug = False
                    ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "The logging level was set to NORMAL.")
                End If
            ElseIf cfg.Key.Equals("LogPath", StringComparison.OrdinalIgnoreCase) Then
                ' LogPath moves logging to a new folder; only a String value is acted on.
                If TypeOf (cfg.Value) Is String Then
                    ' A folder equal to the current one, ignoring case, is answered with
                    ' BadRequest and nothing changes.
                    If cfg.Value.ToString.Equals(_logsPath, StringComparison.OrdinalIgnoreCase) Then
                        ret = New [Return](GetType(String), Net.HttpStatusCode.BadRequest, method.MethodID, Guid.Empty, "The new log path is the same as the current path.  No changes were made.")
                    Else
                        ' A missing folder is created; if creation fails, a NotFound reply
                        ' carrying the exception is put into ret.
                        If Not IO.Directory.Exists(CStr(cfg.Value)) Then
                            Try
                                IO.Directory.CreateDirectory(CStr(cfg.Value))
                            Catch ex As Exception
                                ret = New [Return](GetType(Exception), Net.HttpStatusCode.NotFound, method.MethodID, Guid.Empty, ex)
                            End Try
                        End If

                        Dim nextLogFilename As String = cfg.Value.ToString & "\ProxyLog.svclog"
                        ' An existing ProxyLog.svclog in the target folder is renamed after its
                        ' last write time, as at startup. If that fails, the new log gets a
                        ' numbered name instead: with 2 files matching *.ProxyLog.*svclog there,
                        ' ProxyLog.svclog becomes ProxyLog.(3).svclog.
                        If IO.File.Exists(nextLogFilename) Then
                            Try
                                ' FileSystem.RenameFile takes a bare new name, hence GetFileName
                                ' around the changed path.
                                Microsoft.VisualBasic.FileIO.FileSystem.RenameFile(
                                    nextLogFilename,
                                    IO.Path.GetFileName(
                                        IO.Path.ChangeExtension(nextLogFilename,
                                                                IO.File.GetLastWriteTime(nextLogFilename).ToString("s").Replace(":", ".") & ".svclog")))
                            Catch ex As Exception
                                _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Warning, 0, "Could not rename existing log file: " & ex.Message)
                                Dim i As Integer = IO.Directory.GetFiles(IO.Path.GetDirectoryName(nextLogFilename), "*.ProxyLog.*svclog").Count
                                nextLogFilename = IO.Path.ChangeExtension(nextLogFilename, "(" & i + 1 & ").svclog")
                            End Try
                        End If
                        Try
                            ' The log written so far is copied to the new file so its history
                            ' carries over; a copy failure is ignored.
                            IO.File.Copy(_logFile, nextLogFilename)
                        Catch ex As Exception
                        End Try
                        _logsPath = IO.Path.GetDirectoryName(nextLogFilename)
                        Dim oldLogFileName As String = _logFile
                        _logFile = nextLogFilename
                        ' The new listener is added before the old one is removed, so trace output
                        ' always has a listener. The old one is closed and disposed before its
                        ' file is deleted.
                        Dim newListener As New System.Diagnostics.XmlWriterTraceListener(nextLogFilename, "Ellerix Powershell Proxy")
                        Trace.Listeners.Add(newListener)
                        Trace.Listeners.Remove(_traceLog)
                        _traceLog.Close()
                        _traceLog.Dispose()
                        _traceLog = newListener
                        Try
                            ' A delete failure is only logged, through the new listener.
                            IO.File.Delete(oldLogFileName)
                        Catch ex As Exception
                            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Warning, 0, "Unable to remove old log file from previous location: " & ex.Message)
                        End Try
                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, method.MethodID, Guid.Empty, "Log path changed")
                    End If
                End If

            End If
        Next
    End Sub


    ''' <summary>
    ''' Releases everything a caller holds: each of its MSOL and Exchange sessions is closed through
    ''' DoMethod, then the disconnect reply is sent and its writer is closed. The close calls must
    ''' run while the caller's writer is still in _outs, since DoMethod ignores methods from callers
    ''' without one.
    ''' </summary>
    Private Sub DoClientDisconnect(ByVal disconnectMethod As Method, ByRef ret As [Return])
        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Closing client sessions...")
        If _msolPS.ContainsKey(disconnectMethod.CallerID) Then
            ' ToArray takes a snapshot, so the close calls can change the dictionaries without
            ' breaking the loop.
            For Each psCall As KeyValuePair(Of String, MSOLProxyClient) In _msolPS(disconnectMethod.CallerID).ToArray
                Dim msolClosePSCall As New Method(Method.Methods.CloseMSOLPowershell, disconnectMethod.CallerID, True) With {
                    .SessionID = psCall.Value.SessionID
                }
                DoMethod(msolClosePSCall)
            Next
        End If

        If _exchPS.ContainsKey(disconnectMethod.CallerID) Then
            For Each psCall As KeyValuePair(Of String, ExchangePowershellProxy) In _exchPS(disconnectMethod.CallerID).ToArray
                Dim exchClosePSCall As New Method(Method.Methods.CloseExchangePowershell, disconnectMethod.CallerID, True) With {
                    .SessionID = psCall.Value.SessionID
                }
                DoMethod(exchClosePSCall)
            Next
        End If

        If _outs.ContainsKey(disconnectMethod.CallerID) Then
            SyncLock _outs
                ' The reply is written here directly, because once the caller is added to
                ' _disconnectedCallers below, DoMethod no longer sends it anything. ret is still
                ' filled so that CheckCallers can log it.
                _outs(disconnectMethod.CallerID).WriteData(CType(New [Return](GetType(String), Net.HttpStatusCode.OK, disconnectMethod.MethodID, Guid.Empty, "Caller disconnect completed."), Byte()), False)
                _outs(disconnectMethod.CallerID).CloseMailSlot()
                _outs.Remove(disconnectMethod.CallerID)
            End SyncLock
        End If

        'Remember this caller as one that has disconnected
        SyncLock _disconnectedCallers
            ' Remembered so that later methods from this caller are dropped.
            _disconnectedCallers.Add(disconnectMethod.CallerID)
        End SyncLock

        'Reply back to ensure the client we have shutdown here properly
        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, disconnectMethod.MethodID, Guid.Empty, "Caller disconnect completed.")

    End Sub

    ''' <summary>
    ''' Runs one request and sends its Return to the caller's reply slot. Cases that leave ret as
    ''' Nothing, such as GetVersion, Shutdown and branches whose session is not found, send nothing.
    ''' Exceptions become an InternalServerError Return unless the caller has gone away.
    ''' </summary>
    Private Sub DoMethod(ByVal m As Method)
        ' Set up return value
        If m Is Nothing Then Return
        Dim ret As [Return] = Nothing

        'No return is required if no output queue exists for this caller (Connect is the only exception)
        'This should only occur in a DEBUG scenario.
        If m.Method <> Method.Methods.Connect AndAlso
           Not _outs.ContainsKey(m.CallerID) OrElse
           _disconnectedCallers.Contains(m.CallerID) Then Return
        ' AndAlso binds tighter than OrElse above. Methods other than Connect from a caller with
        ' no reply writer, and any method from a caller recorded as disconnected, have already
        ' returned before this point.
        Try
            Select Case m.Method
                Case Method.Methods.Connect
                    Dim AcceptedAssemblies As HashSet(Of String)
                    ' "acceptedAssemblies" may be any IEnumerable: non-String items are dropped
                    ' and names compare ignoring case. Without the key, Nothing is passed on.
                    If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("acceptedAssemblies") Then
                        AcceptedAssemblies = New HashSet(Of String)(
                            CType(CType(m.MethodParameters, Dictionary(Of String, Object))("acceptedAssemblies"),
                                  IEnumerable).OfType(Of String),
                            StringComparer.OrdinalIgnoreCase)
                    End If
                    ret = ClientConnect(m.CallerID, m.MethodID, m.CallerPID, AcceptedAssemblies)

                Case Method.Methods.ConnectToOffice365MSOL
                    ' Only reports whether an MSOL session for "user" already exists and creates
                    ' nothing. True carries the first matching session's ID. False is returned
                    ' when no session matches, or when the request's own SessionID names a session
                    ' whose reference count is 0.
                    SyncLock _sessionLocker
                        Dim username As String = CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("user"))
                        If _msolpsSessions.Any(Function(__) __.Value.UserName.Equals(username, StringComparison.OrdinalIgnoreCase)) Then
                            If _msolpsSessions.ContainsKey(m.SessionID) AndAlso _msolpsSessions(m.SessionID).ReferenceCount = 0 Then
                                ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                            Else
                                Dim kvp As KeyValuePair(Of Guid, MSOLProxyClient) = _msolpsSessions.First(Function(__) __.Value.UserName.Equals(username, StringComparison.OrdinalIgnoreCase))
                                ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, kvp.Key, True)
                            End If
                        Else
                            ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                        End If
                    End SyncLock
                Case Method.Methods.IsOffice365ExchangeConnected
                    'Normally reading dictionary values does not need to be done with synchronization, but it does here in order for this method to not return erroneously
                    SyncLock _sessionLocker
                        Dim psParams As Dictionary(Of String, Object) = CType(m.MethodParameters, Dictionary(Of String, Object))
                        Dim username As String = CStr(psParams("user"))
                        Dim servername As String = CStr(psParams("server"))
                        If _exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username) Then
                            If _exchPS(m.CallerID)(username).ServerName.Equals(servername, StringComparison.OrdinalIgnoreCase) Then
                                If _exchPS(m.CallerID)(username).Ready Then
                                    ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, _exchPS(m.CallerID)(username).SessionID, True)
                                Else
                                    ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                                End If
                            Else
                                ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                            End If
                        Else
                            ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, Guid.Empty, False)
                        End If
                    End SyncLock
                Case Method.Methods.Disconnect
                    ' Disconnect sends its own reply and marks the caller disconnected, so the ret
                    ' filled here is not sent again below.
                    DoClientDisconnect(m, ret)
                Case Method.Methods.GetVersion
                Case Method.Methods.ConfigureProxy
                    DoSetProxyConfig(m, ret)

                Case Method.Methods.ConnectToExchangePowershell
                    ' There are three outcomes. If this caller already has the user, that session
                    ' is returned as it is, with no extra reference. If another caller has the
                    ' user, the session gets AddRef and this caller is given that caller's inner
                    ' dictionary. Otherwise a new session is created and connected.
                    SyncLock _sessionLocker
                        Dim username As String =
                            CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("username"))
                        If _exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username) Then
                            Dim exchPS As ExchangePowershellProxy = _exchPS(m.CallerID).Item(username)
                            ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                             "Existing Exchange Powershell found for user '" & username & "'. Reference count is now: " & exchPS.ReferenceCount & ".")
                        Else
                            If _exchPS.Any(Function(__) __.Value.ContainsKey(username)) Then
                                'Existing connection found of this user for a different caller
                                Dim exchPS As ExchangePowershellProxy
                                SyncLock _exchPS
                                    Dim userExchangeSessions As Dictionary(Of String, ExchangePowershellProxy) =
                                        _exchPS.First(Function(__) __.Value.ContainsKey(username)).Value
                                    exchPS = userExchangeSessions(username)
                                    exchPS.AddRef()
                                    ' This caller now points at the same dictionary object as the
                                    ' other caller, not at a copy.
                                    _exchPS(m.CallerID) = userExchangeSessions
                                End SyncLock
                                SyncLock _expsSessions
                                    _expsSessions(exchPS.SessionID) = exchPS
                                End SyncLock
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                                 "Existing Exchange Powershell session found for user '" & username & "'. Reference count is now: " & exchPS.ReferenceCount & ".")
                            Else
                                'No Exchange Powershell instance found, so create a new one
                                Dim exchPS As New ExchangePowershellProxy(username, CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("password")), 3600, 0, 0)
                                ' A missing "cmdlets" entry is added as Nothing, so the lookup
                                ' below does not throw KeyNotFoundException.
                                If Not CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("cmdlets") Then CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets") = Nothing
                                ' The connect runs before the session is registered; if it throws,
                                ' nothing is added to either dictionary and the error goes back to
                                ' the caller through the Catch below.
                                exchPS.ConnectExchangePowershell(CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("exchangeserver")),
                                                                 CType(m.MethodParameters, Dictionary(Of String, Object))("usessl"),
                                                                 CType(CType(m.MethodParameters, Dictionary(Of String, Object))("authtype"), Runspaces.AuthenticationMechanism),
                                                                 CType(CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets"), String()))
                                SyncLock _exchPS
                                    ' Inner dictionaries key usernames ignoring case.
                                    If Not _exchPS.ContainsKey(m.CallerID) Then _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                    _exchPS(m.CallerID)(username) = exchPS
                                End SyncLock
                                SyncLock _expsSessions
                                    _expsSessions(exchPS.SessionID) = exchPS
                                End SyncLock
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                                 "New Exchange Powershell session for user '" & username & "' was created. Reference count is now: " & exchPS.ReferenceCount & ".")
                            End If
                        End If
                    End SyncLock
                Case Method.Methods.ConnectToOffice365ExchangePowershell
                    ' Same three-way logic as ConnectToExchangePowershell, but a new session
                    ' connects through ConnectOffice365Powershell with only the cmdlet list.
                    SyncLock _sessionLocker
                        Dim username As String =
                            CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("username"))
                        If _exchPS.ContainsKey(m.CallerID) AndAlso _exchPS(m.CallerID).ContainsKey(username) Then
                            Dim exchPS As ExchangePowershellProxy = _exchPS(m.CallerID).Item(username)
                            ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                             "Existing Office365 Exchange Powershell found for user '" & username & "' Reference count is now: " & exchPS.ReferenceCount & ".")
                        Else
                            If _exchPS.Any(Function(__) __.Value.ContainsKey(username)) Then
                                'Existing connection found of this user for a different caller
                                Dim exchPS As ExchangePowershellProxy
                                SyncLock _exchPS
                                    Dim userExchangeSessions As Dictionary(Of String, ExchangePowershellProxy) =
                                        _exchPS.First(Function(__) __.Value.ContainsKey(username)).Value
                                    exchPS = userExchangeSessions(username)
                                    exchPS.AddRef()
                                    _exchPS(m.CallerID) = userExchangeSessions
                                End SyncLock
                                SyncLock _expsSessions
                                    _expsSessions(exchPS.SessionID) = exchPS
                                End SyncLock
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                                 "Existing Office 365 Exchange Powershell found for user '" & username & "'. Reference count is now: " & exchPS.ReferenceCount & ".")
                            Else
                                'No Exchange Powershell instance found, so create a new one
                                Dim exchPS As New ExchangePowershellProxy(username, CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("password")), 3600, 0, 0)
                                If Not CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("cmdlets") Then CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets") = Nothing
                                exchPS.ConnectOffice365Powershell(CType(CType(m.MethodParameters, Dictionary(Of String, Object))("cmdlets"), String()))
                                SyncLock _exchPS
                                    If Not _exchPS.ContainsKey(m.CallerID) Then _exchPS(m.CallerID) = New Dictionary(Of String, ExchangePowershellProxy)(StringComparer.OrdinalIgnoreCase)
                                    _exchPS(m.CallerID)(username) = exchPS
                                End SyncLock
                                SyncLock _expsSessions
                                    _expsSessions(exchPS.SessionID) = exchPS
                                End SyncLock
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, exchPS.SessionID,
                                                 "New Office365 Exchange Powershell session for user '" & username & "' was created. Reference count is now: " & exchPS.ReferenceCount & ".")
                            End If
                        End If
                    End SyncLock
                Case Method.Methods.ConnectToOffice365MSOLPowershell
                    ' Like the Exchange connects, except that sharing with another caller only
                    ' counts a worker whose process is still running. A new session is a separate
                    ' MSOLProxy process reached through MSOLProxyClient.
                    SyncLock _sessionLocker
                        Dim username As String = CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("username"))
                        If _msolPS.ContainsKey(m.CallerID) AndAlso _msolPS(m.CallerID).ContainsKey(username) Then
                            'The client already has a proxy PS client connected with the username/server specified
                            If Not _msolpsSessions(_msolPS(m.CallerID).Item(username).SessionID).ProcessExists Then
                                _msolPS.Remove(m.CallerID)
                            End If
                            ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, _msolPS(m.CallerID).Item(username).SessionID,
                                             "Existing Office365 MSOL session found for user '" & username & "'.")
                        Else
                            Dim msolps As MSOLProxyClient
                            If _msolPS.Any(Function(__) __.Value.ContainsKey(username) AndAlso __.Value(username).ProcessExists) Then
                                SyncLock _msolPS
                                    Dim userMsolSessions As Dictionary(Of String, MSOLProxyClient) =
                                        _msolPS.First(Function(__) __.Value.ContainsKey(username)).Value
                                    msolps = userMsolSessions(username)
                                    msolps.AddRef()
                                    'Reconnect the caller to the existing session
                                    _msolPS(m.CallerID) = userMsolSessions
                                End SyncLock
                                SyncLock _msolpsSessions
                                    _msolpsSessions(msolps.SessionID) = msolps
                                End SyncLock
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, msolps.SessionID,
                                                 "Existing Office365 MSOL session found for user '" & username & "'. Reference count is now: " & msolps.ReferenceCount & ".")
                            Else
                                'No matching MSOL proxy instance found, so create a new one
                                msolps = New MSOLProxyClient(username, True)
                                ' When the worker process exits, every caller entry holding that
                                ' user and the session itself are removed, so the next connect for
                                ' the user starts a new worker.
                                AddHandler msolps.MSOLProcessExited,
                                           Sub(SessionID, PID)
                                               If _msolpsSessions.ContainsKey(SessionID) Then
                                                   Dim exitedUser As String = _msolpsSessions(SessionID).UserName
                                                   SyncLock _msolPS
                                                       For Each s As KeyValuePair(Of Guid, Dictionary(Of String, MSOLProxyClient)) In _msolPS.ToArray
                                                           If s.Value.ContainsKey(exitedUser) Then _msolPS.Remove(s.Key)
                                                       Next
                                                   End SyncLock
                                                   SyncLock _msolpsSessions
                                                       _msolpsSessions.Remove(SessionID)
                                                   End SyncLock
                                               End If
                                           End Sub
                                ' ConnectToProxy goes to the worker first; only on OK is the
                                ' client registered for the caller and the login attempted.
                                Dim r As [Return] = msolps.ConnectToProxy
                                If r.Code = Net.HttpStatusCode.OK Then
                                    SyncLock _msolPS
                                        If Not _msolPS.ContainsKey(m.CallerID) Then _msolPS(m.CallerID) = New Dictionary(Of String, MSOLProxyClient)(StringComparer.OrdinalIgnoreCase)
                                        _msolPS(m.CallerID)(username) = msolps
                                    End SyncLock
                                    ' The caller entry is added before the login, which is why the
                                    ' failure branch below removes it again.
                                    ret = msolps.ConnectToMSOLPowershell(username, CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("password")))
                                    If ret.Code = Net.HttpStatusCode.OK Then
                                        SyncLock _msolpsSessions
                                            _msolpsSessions(msolps.SessionID) = msolps
                                        End SyncLock
                                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, msolps.SessionID,
                                                         "New Office365 MSOL Powershell session for user '" & username & "' was created. Reference count is now: " & msolps.ReferenceCount & ".")
                                    Else
                                        'The session could not be connected by the proxy so there must have been a credentials problem...
                                        'Disconnect the proxy and return
                                        msolps.Shutdown(New Method(Method.Methods.Shutdown, m.CallerID, True))
                                        ' A failed login shuts the worker down and removes this
                                        ' caller's MSOL entry. The worker's reply is passed on
                                        ' with this request's MethodID and the new SessionID.
                                        _msolPS.Remove(m.CallerID)
                                        ret = New [Return](ret.ValueType, ret.Code, m.MethodID, msolps.SessionID, ret.Value)
                                    End If
                                End If
                            End If
                        End If
                    End SyncLock
                Case Method.Methods.CloseExchangePowershell
                    ' Only a known session that reports Ready is released; otherwise ret stays
                    ' Nothing and no reply is sent. ReleaseRef decrements a nonzero count, and the
                    ' reply then reports the new count, or 0 when the entry is gone or has reached
                    ' 0. A count already at 0 is answered with False.
                    SyncLock _sessionLocker
                        If _expsSessions.ContainsKey(m.SessionID) AndAlso _expsSessions(m.SessionID).Ready Then
                            Try
                                Dim username As String = _expsSessions(m.SessionID).Username
                                If _expsSessions(m.SessionID).ReferenceCount Then
                                    'This is the non-final release of this session
                                    _expsSessions(m.SessionID).ReleaseRef()
                                    If _expsSessions.ContainsKey(m.SessionID) AndAlso _expsSessions(m.SessionID).ReferenceCount = 0 Then
                                        'Last pass from before is now 0, so the session has been closed
                                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         "Session for user '" & username & "' was released.  Reference count is now: " & 0 & ".")
                                    Else
                                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         "Session for user '" & username & "' was released.  Reference count is now: " & _expsSessions(m.SessionID).ReferenceCount & ".")
                                    End If
                                Else
                                    ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         False)
                                End If
                            Catch ex As Exception
                                _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                                ret = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID,
                                                 New Exception(ex.ToString))
                            End Try
                        End If
                    End SyncLock
                Case Method.Methods.CloseMSOLPowershell
                    SyncLock _sessionLocker
                        ' With a "username" parameter, every session of that user is closed
                        ' outright, whatever its reference count, and removed from _msolpsSessions
                        ' and from this caller's map. CloseMSOLPowershellSession waits for each
                        ' worker process to exit.
                        If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("username") Then
                            'This call comes from Traypad to close all sessions for this user.  
                            'NOTE: This effectively shuts down the Powershell process used to connect to MSOL because the proxy will exit when the initial session is closed...
                            For Each s As KeyValuePair(Of Guid, MSOLProxyClient) In _msolpsSessions.Where(Function(__) __.Value.UserName.Equals(CType(m.MethodParameters, Dictionary(Of String, Object))("username").ToString, StringComparison.OrdinalIgnoreCase)).ToArray
                                ret = s.Value.CloseMSOLPowershellSession(m)
                                ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                 "All sessions for user '" & CType(m.MethodParameters, Dictionary(Of String, Object))("username").ToString & "' was released")
                                If _msolpsSessions.ContainsKey(s.Key) Then
                                    _msolpsSessions.Remove(s.Key)
                                    If _msolPS.ContainsKey(m.CallerID) AndAlso _msolPS(m.CallerID).ContainsKey(CType(m.MethodParameters, Dictionary(Of String, Object))("username").ToString) Then
                                        _msolPS(m.CallerID).Remove(CType(m.MethodParameters, Dictionary(Of String, Object))("username").ToString)
                                    End If
                                End If
                            Next
                        Else
                            ' Without a username, the session named by SessionID loses one
                            ' reference. At 0 its worker session is closed, which waits for the
                            ' worker process to exit. A count already at 0 is answered with False.
                            If _msolpsSessions.ContainsKey(m.SessionID) Then
                                Dim username As String = _msolpsSessions(m.SessionID).UserName
                                If _msolpsSessions(m.SessionID).ReferenceCount Then
                                    _msolpsSessions(m.SessionID).ReleaseRef()
                                    If _msolpsSessions(m.SessionID).ReferenceCount = 0 Then
                                        _msolpsSessions(m.SessionID).CloseMSOLPowershellSession(m)
                                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         "Session for user '" & username & "' was released.  Reference count is now: 0.")
                                    Else
                                        ret = New [Return](GetType(String), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         "Session for user '" & username & "' was released.  Reference count is now: " & _msolpsSessions(m.SessionID).ReferenceCount & ".")
                                    End If
                                Else
                                    ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID,
                                                         False)
                                End If
                            End If
                        End If
                    End SyncLock
                Case Method.Methods.SetPSVariable
                    ' Exchange sessions run in this process. MSOL sessions forward the whole
                    ' request to their worker, and the worker's Boolean result is rewrapped with
                    ' this request's IDs.
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim b As Boolean = _expsSessions(m.SessionID).SetVariable(
                            CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString,
                            CType(m.MethodParameters, Dictionary(Of String, Object))("value"))
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, b)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim r As [Return] = _msolpsSessions(m.SessionID).SetVariable(m)
                        'Note that the Return.Value return value is a Boolean.  Constructing the new return to convert to string would result in failure
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, r.Value)
                    End If
                Case Method.Methods.GetPSVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim o As Object = _expsSessions(m.SessionID).GetVariable(CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString,
                                                                                CType(m.MethodParameters, Dictionary(Of String, Object))("default"))
                        ' o?.GetType gives Nothing when the variable's value is Nothing; the value
                        ' itself travels as a TypelessObject.
                        ret = New [Return](o?.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, TypelessObject.CreateFromObject(o))
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim r As [Return] = _msolpsSessions(m.SessionID).GetVariable(m)
                        'Note that the Return.Value return value is likely a String.  Constructing the new return to convert to string would result in failure
                        ret = New [Return](CObj(r).GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, r.Value)
                    End If
                Case Method.Methods.ClearPSVariables
                    ' "varnames" is converted to a String array late-bound. The per-name results
                    ' are discarded, and the reply is True whenever the session is found.
                    Dim varNames As String() = CType(m.MethodParameters, Dictionary(Of String, Object))("varnames")
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        For Each varName As String In varNames
                            Dim b As Boolean = _expsSessions(m.SessionID).ClearVariable(varName)
                        Next
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim r As [Return] = _msolpsSessions(m.SessionID).ClearVariables(m)
                        'Note that the Return.Value return value is a Boolean.  Constructing the new return to convert to string would result in failure
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    End If
                Case Method.Methods.ClearPSVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim b As Boolean = _expsSessions(m.SessionID).ClearVariable(
                            CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString)
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, b)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim r As [Return] = _msolpsSessions(m.SessionID).ClearVariable(m)
                        'Note that the Return.Value return value is a Boolean.  Constructing the new return to convert to string would result in failure
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, r.Value)
                    End If
                Case Method.Methods.RemovePSVariable
                    If _expsSessions.ContainsKey(m.SessionID) Then
                        Dim b As Boolean = _expsSessions(m.SessionID).RemoveVariable(
                            CType(m.MethodParameters, Dictionary(Of String, Object))("varname").ToString)
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, b)
                    ElseIf _msolpsSessions.ContainsKey(m.SessionID) Then
                        Dim r As [Return] = _msolpsSessions(m.SessionID).RemoveVariable(m)
                        'Note that the Return.Value return value is a Boolean.  Constructing the new return to convert to string would result in failure
                        ret = New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, r.Value)
                    End If
                Case Method.Methods.Shutdown
                    ' Shutdown sends no reply; ShutdownProxy closes all sessions and wakes main so
                    ' that it exits.
                    ShutdownProxy()
                Case Method.Methods.RunExchangePSScript
                    ' When cmdlet logging is on, the script and its server are logged before the
                    ' script runs. The lookup throws KeyNotFoundException for an unknown
                    ' SessionID, which ends in the Catch below.
                    If _cmdletLoggingEnabled Then _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Script Call to '" & _expsSessions(m.SessionID).ServerName & "': " & CType(m.MethodParameters, Dictionary(Of String, Object))("script").ToString)

                    DoRunExchangePowershellScript(m, ret)
                Case Method.Methods.RunMSOLPowershellScript
                    If _cmdletLoggingEnabled Then _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "MSOL Script Call to '" & _msolpsSessions(m.SessionID).UserName & "': " & CType(m.MethodParameters, Dictionary(Of String, Object))("script").ToString)
                    DoRunMSOLPowershellScript(m, ret)
                    ' The worker's reply is rewrapped so it carries this request's MethodID and
                    ' SessionID.
                    ret = New [Return](ret.ValueType, ret.Code, m.MethodID, m.SessionID, ret.Value)
            End Select
        Catch ex As Exception
            ' No error reply is attempted during shutdown, or for a caller without a recorded PID
            ' or a live reply slot. CheckCallers may disconnect the caller, so the same tests are
            ' repeated after it.
            If _shuttingDown Then Exit Try
            If Not _callerPIDs.ContainsKey(m.CallerID) Then Exit Try
            If Not _outs.ContainsKey(m.CallerID) Then Exit Try
            If Not _outs(m.CallerID).SlotExists Then Exit Try

            CheckCallers()

            If Not _callerPIDs.ContainsKey(m.CallerID) Then Exit Try
            If Not _outs.ContainsKey(m.CallerID) Then Exit Try
            If Not _outs(m.CallerID).SlotExists Then Exit Try

            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            ' A PowerShell remote error with an ErrorRecord becomes a PowerShellException carrying
            ' the category fields. Other errors keep only the message, so the stack trace is left
            ' in the log.
            If TypeOf (ex) Is System.Management.Automation.RemoteException Then
                Dim rex As System.Management.Automation.RemoteException = TryCast(ex, System.Management.Automation.RemoteException)
                If rex.ErrorRecord IsNot Nothing Then
                    ' Normally, if the errorrecord information is available,
                    ' we want to use the more descriptive PowerShellException
                    Dim newex As New PowerShellException(ex.Message,
                                                         rex.ErrorRecord.CategoryInfo.Activity,
                                                         rex.ErrorRecord.CategoryInfo.Category.ToString,
                                                         rex.ErrorRecord.CategoryInfo.Reason,
                                                         rex.ErrorRecord.CategoryInfo.TargetName,
                                                         rex.ErrorRecord.CategoryInfo.TargetType)
                    ret = New [Return](newex.GetType, Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(newex, CoreType))
                Else
                    ret = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New Exception(ex.Message), CoreType))
                End If
            ElseIf TypeOf (ex) Is MultipleErrorsException Then
                ' Each inner exception of a MultipleErrorsException is converted the same way
                ' before the set is wrapped again.
                Dim exceptionList As New List(Of Exception)
                For Each e As Exception In DirectCast(ex, MultipleErrorsException).Exceptions
                    If TypeOf (e) Is System.Management.Automation.RemoteException Then
                        Dim rex As System.Management.Automation.RemoteException = TryCast(e, System.Management.Automation.RemoteException)
                        If rex.ErrorRecord IsNot Nothing Then
                            ' Normally, if the errorrecord information is available,
                            ' we want to use the more descriptive PowerShellException
                            Dim newex As New PowerShellException(e.Message,
                                                                 rex.ErrorRecord.CategoryInfo.Activity,
                                                                 rex.ErrorRecord.CategoryInfo.Category.ToString,
                                                                 rex.ErrorRecord.CategoryInfo.Reason,
                                                                 rex.ErrorRecord.CategoryInfo.TargetName,
                                                                 rex.ErrorRecord.CategoryInfo.TargetType)
                            exceptionList.Add(newex)
                        Else
                            exceptionList.Add(New Exception(ex.Message))
                        End If
                    Else
                        exceptionList.Add(e)
                    End If
                Next
                Dim newmulti As New MultipleErrorsException(ex.Message, exceptionList)
                ret = New [Return](GetType(MultipleErrorsException), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(newmulti, CoreType))

            Else
                ' Ok, not a PowerShell error
                ret = New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, CType(New Exception(ex.Message), CoreType))
            End If
        End Try

        ' Send return to caller
        If ret IsNot Nothing Then
            Try
                ' Session lifecycle methods always log their outcome, including the text when the
                ' Return value is a String.
                Select Case m.Method
                    Case Method.Methods.Disconnect, Method.Methods.GetVersion,
                         Method.Methods.ConnectToExchangePowershell, Method.Methods.ConnectToOffice365ExchangePowershell, Method.Methods.ConnectToOffice365MSOLPowershell,
                         Method.Methods.CloseExchangePowershell, Method.Methods.CloseMSOLPowershell, Method.Methods.Shutdown
                        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Method return state for '" & m.Method.ToString & "': " & ret.Code.ToString & "[" & CType(ret.Code, Integer) & "]; " & If(ret.ValueType Is GetType(String), ret.Value.ToString, ""))
                End Select
                If _traceLevelDebug Then
                    _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Method return state for '" & m.Method.ToString & "': " & ret.Code.ToString & "[" & CType(ret.Code, Integer) & "]; MethodID: " & ret.OriginalMethodID.ToString & "; SessionID: " & ret.SessionID.ToString)
                End If

                ' The writer lookup throws KeyNotFoundException if the caller's entry is gone;
                ' that lands in the Catch below, like a failed write.
                If Not _disconnectedCallers.Contains(m.CallerID) AndAlso _outs(m.CallerID).SlotExists Then
                    _outs(m.CallerID).WriteData(CType(ret, Byte()), False)
                End If
            Catch ex As Exception
                ' Same two-stage check as above: a failed send is only logged when the caller
                ' still looks alive after CheckCallers.
                If _shuttingDown Then Exit Try
                If Not _callerPIDs.ContainsKey(m.CallerID) Then Exit Try
                If Not _outs.ContainsKey(m.CallerID) Then Exit Try
                If Not _outs(m.CallerID).SlotExists Then Exit Try

                'The check below may drop an open mailslot since the client is not likely sending an unsolicited message
                CheckCallers()

                If Not _callerPIDs.ContainsKey(m.CallerID) Then Exit Try
                If Not _outs.ContainsKey(m.CallerID) Then Exit Try
                If Not _outs(m.CallerID).SlotExists Then Exit Try

                _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            End Try
        End If
        ' Back to gray once the request is handled; the early returns at the top of DoMethod skip
        ' this.
        _trayIcon?.SetIconGray()
    End Sub

    ''' <summary>
    ''' Called from the tray or by a Shutdown request. Setting _shuttingDown first silences error
    ''' logging and stops the caller monitor and the processors.
    ''' </summary>
    Private Sub ShutdownProxy()
        _shuttingDown = True
        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Shutting down...")
        ' Every MSOL worker gets a Shutdown request, which DoMethodCall sends without awaiting a
        ' reply; every Exchange session is closed in this process.
        SyncLock _msolPS
            For Each msol As KeyValuePair(Of Guid, Dictionary(Of String, MSOLProxyClient)) In _msolPS
                For Each MSOLConn As KeyValuePair(Of String, MSOLProxyClient) In msol.Value
                    _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Shutting down MSOL instance '" & MSOLConn.Key.ToString & "'")
                    MSOLConn.Value.Shutdown(New Method(Method.Methods.Shutdown, msol.Key, True))
                Next
            Next
        End SyncLock
        'Close any active Exchange Powershell sessions
        SyncLock _exchPS
            For Each exPS As KeyValuePair(Of Guid, Dictionary(Of String, ExchangePowershellProxy)) In _exchPS
                For Each exConn As KeyValuePair(Of String, ExchangePowershellProxy) In exPS.Value
                    _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Shutting down Exchange Powershell instance " & exConn.Key.ToString & "")
                    exConn.Value.CloseSession()
                Next
            Next
        End SyncLock

        'Signal the main thread to exit
        SyncLock _exitLocker
            ' Wakes main from Monitor.Wait. The lock can only be taken while main is waiting, so
            ' the pulse is not lost.
            Threading.Monitor.Pulse(_exitLocker)
        End SyncLock
        'Wake the method queue processor threads so that they can stop
        Thread.Sleep(100)
        ' Pending requests are discarded. A Nothing item is queued and the queue pulsed, so a
        ' waiting processor wakes, DoMethod returns for the Nothing, and the processor then sees
        ' the shutdown flags and ends.
        For Each q As Queue(Of Method) In _methodQueues
            SyncLock q
                q.Clear()
                q.Enqueue(Nothing)
                Monitor.Pulse(q)
            End SyncLock
        Next
    End Sub

    Private Sub DoRunMSOLPowershellScript(ByVal m As Method, ByRef ret As [Return])
        ' Forwards to the session's worker. An unknown SessionID throws KeyNotFoundException,
        ' which DoMethod turns into an error reply.
        ret = _msolpsSessions(m.SessionID).CallMSOLPowershellScript(m)
    End Sub

    Private Sub DoRunExchangePowershellScript(ByVal m As Method, ByRef ret As [Return])
        ' The caller must hold at least one Exchange session, but the script runs in the session
        ' named by SessionID, which may be this caller's own or one it shares.
        If _exchPS.ContainsKey(m.CallerID) Then
            Dim result As Collections.ObjectModel.Collection(Of PSObject) = _expsSessions(m.SessionID).CallScript(CStr(CType(m.MethodParameters, Dictionary(Of String, Object))("script")))
            DoPowershellResult(m, result, ret)
        Else
            ' Without a session, the SessionStateException reaches the caller as an
            ' InternalServerError through DoMethod's Catch.
            Throw New SessionStateException("An existing session is required for this caller '" & m.CallerID.ToString & "'.  Please use ConnectExchangePowershell to establish a session.")
        End If
    End Sub

    Private Sub DoPowershellResult(ByVal m As Method, ByVal result As Collections.ObjectModel.Collection(Of PSObject), ByRef ret As [Return])
        ' "returnproperties" is compared with True late-bound, and a missing key throws
        ' KeyNotFoundException. When it is False, the reply has no value even if the script
        ' produced output. "propstoget" replaces the empty default set, and that set goes to
        ' TypelessObject.CreateFromPSObjects with the results.
        If CType(m.MethodParameters, Dictionary(Of String, Object))("returnproperties") = True Then
            Dim PropsRequested As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If CType(m.MethodParameters, Dictionary(Of String, Object)).ContainsKey("propstoget") Then
                PropsRequested = CType(CType(m.MethodParameters, Dictionary(Of String, Object))("propstoget"), HashSet(Of String))
            End If
            ' Zero result objects give an OK reply with no value type and no value.
            If result.Count > 0 Then
                Dim psresult As TypelessObject = TypelessObject.CreateFromPSObjects(result, PropsRequested)
                ret = New [Return](psresult.GetType, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, psresult)
            Else
                ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
            End If
        Else
            ret = New [Return](Nothing, Net.HttpStatusCode.OK, m.MethodID, m.SessionID, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Registers a caller: a reply writer on a slot named by the CallerID text, its process ID for
    ''' CheckCallers, and its accepted assemblies. A CallerID that is already connected is only
    ''' noted in UnhandledExceptions.txt and keeps its writer. Both paths prune dead callers and
    ''' answer Accepted (202).
    ''' </summary>
    Private Function ClientConnect(ByVal CallerID As Guid, ByVal MethodID As Guid, ByVal CallerPID As Integer, ByVal AcceptedAssemblies As HashSet(Of String)) As [Return]
        If _outs.ContainsKey(CallerID) Then
            IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\UnhandledExceptions.txt",
                                  Now.ToString("s") &
                                  ":: " &
                                  System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                  " - Current Method: .ClientConnect" & vbCrLf &
                                  vbTab & "Client ID '" & CallerID.ToString & "' has already connected to this proxy before." & vbCrLf & vbCrLf & vbCrLf)
        Else
            'This is (possibly) a disconnected Caller reconnecting
            If _disconnectedCallers.Contains(CallerID) Then
                ' A caller that had disconnected is taken off the list.
                SyncLock _disconnectedCallers
                    _disconnectedCallers.Remove(CallerID)
                End SyncLock
            End If
            SyncLock _outs
                _outs.Add(CallerID, New CommonClasses.MailSlots.MailSlotWriter(CType(CallerID.ToString, CommonClasses.MailSlots.SlotName), 0))
            End SyncLock
            SyncLock _callerPIDs
                _callerPIDs(CallerID) = CallerPID
            End SyncLock
            ' The set is module-wide, so each new caller replaces the one the previous caller
            ' sent.
            _acceptedAssemblies = AcceptedAssemblies
        End If
        CheckCallers()
        Return New [Return](GetType(String), Net.HttpStatusCode.Accepted, MethodID, Guid.Empty, "Connection successful")
    End Function

    ''' <summary>
    ''' A caller counts as alive while its process ID resolves and its reply slot still exists.
    ''' Anything else, such as a missing writer, a closed slot, or GetProcessById throwing because
    ''' no process has that ID, leads to DoClientDisconnect for it. The loop runs over a snapshot,
    ''' and removals from _callerPIDs wait until after it.
    ''' </summary>
    Private Sub CheckCallers()
        Dim ret As [Return]
        Dim CallersToRemove As New List(Of Guid)
        For Each CP As KeyValuePair(Of Guid, Integer) In _callerPIDs.ToArray
            ' Stops early once a shutdown begins, leaving the remaining callers and any collected
            ' removals untouched.
            If _shuttingDown Then Return
            Try
                Dim p As Process
                p = Process.GetProcessById(CP.Value)
                If p IsNot Nothing Then
                    'Caller has not disconnected
                    If _outs.ContainsKey(CP.Key) Then
                        If _outs(CP.Key).SlotExists Then Continue For
                    End If
                End If
                Continue For
            Catch ex As Exception
                'Caller does not exist anymore
            End Try
            'Caller has gone away....
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "Previous caller '" & CP.Key.ToString & "' (PID=" & CP.Value & ") was found as non-existent.  Releasing resources related to the caller.")
            DoClientDisconnect(New Method(Method.Methods.Disconnect, CP.Key, True), ret)
            ' ret holds the disconnect text set by DoClientDisconnect.
            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, ret.Value.ToString)
            CallersToRemove.Add(CP.Key)
        Next
        SyncLock _callerPIDs
            For Each cp As Guid In CallersToRemove.ToArray
                If _callerPIDs.ContainsKey(cp) Then _callerPIDs.Remove(cp)
            Next
        End SyncLock

    End Sub

    ''' <summary>
    ''' Tray menu toggle: flips cmdlet logging and hands the new state back through IsEnabled.
    ''' </summary>
    Private Sub _trayIcon_EnableCmdletLoggingRequested(ByRef IsEnabled As Boolean) Handles _trayIcon.EnableCmdletLoggingRequested
        _cmdletLoggingEnabled = Not _cmdletLoggingEnabled
        IsEnabled = CType(_cmdletLoggingEnabled, Boolean)
    End Sub

    Private Sub _trayIcon_TotalConnectionsRequested(ByRef connectionCount As Integer) Handles _trayIcon.TotalConnectionsRequested
        ' Counts the callers whose reply slot still exists, converting the Long count to the
        ' Integer parameter.
        connectionCount = _outs.LongCount(Function(__) __.Value.SlotExists)
    End Sub

    Private Sub _trayIcon_ViewLogsRequested() Handles _trayIcon.ViewLogsRequested
        Process.Start(_logFile)
    End Sub
#End Region

    ''' <summary>
    ''' Client for one MSOLProxy.exe worker process. Requests go out on the slot named
    ''' MSOLProxySlotName plus the SessionID, and replies come back on a slot named by the SessionID
    ''' text. Replies are matched to waiting requests by MethodID: each DoMethodCall blocks on its
    ''' own lock object until _in_DataArrived stores the reply and pulses it.
    ''' </summary>
    Private Class MSOLProxyClient
        ''' <summary>
        ''' A new GUID per client; it names both slots and is passed to the worker on its command
        ''' line.
        ''' </summary>
        Public ReadOnly SessionID As Guid
        Private WithEvents _in As CommonClasses.MailSlots.MailSlotReader
        Private _out As CommonClasses.MailSlots.MailSlotWriter
        Private WithEvents _msolProcess As Process
        Private MSOLOutSlotName As String
        ''' <summary>
        ''' One lock object per outstanding MethodID; the requesting thread waits on it and the
        ''' reply handler pulses it.
        ''' </summary>
        Private ReadOnly _methodCallLockers As New Dictionary(Of Guid, Object)
        ''' <summary>
        ''' Replies by MethodID, held here by _in_DataArrived until DoMethodCall collects them.
        ''' </summary>
        Private ReadOnly _methodCallReturns As New Dictionary(Of Guid, [Return])
        Public Const MSOLProxySlotName As String = "Powershell.MSOLProxy.SlotIn.v1.0.0.0-"

        ''' <summary>
        ''' False when this client started no worker, or when the worker has exited.
        ''' </summary>
        Public Function ProcessExists() As Boolean
            If _msolProcess Is Nothing Then Return False
            Return Not _msolProcess.HasExited
        End Function

        ''' <summary>
        ''' Starts at 0; the constructor adds the first reference.
        ''' </summary>
        Private _refCount As Integer = 0
        Public ReadOnly Property ReferenceCount As Integer
            Get
                Return _refCount
            End Get
        End Property

        Public Sub AddRef()
            _refCount += 1
        End Sub

        ''' <summary>
        ''' The count never goes below 0.
        ''' </summary>
        Public Sub ReleaseRef()
            _refCount -= 1
            If _refCount < 0 Then _refCount = 0
        End Sub

        Private _userName As String

        Public ReadOnly Property UserName As String
            Get
                Return _userName
            End Get
        End Property

        ''' <summary>
        ''' Starts the worker unless its inbound slot already exists, then polls for the slot every
        ''' 100 ms for up to 2 seconds. If the slot still has not appeared, the next pass leaves the
        ''' loop and the constructor throws. A constructed client holds one reference.
        ''' </summary>
        Public Sub New(ByVal username As String, Optional ByVal StartCallbackListener As Boolean = True)
            SessionID = Guid.NewGuid
            MSOLOutSlotName = MSOLProxySlotName & SessionID.ToString
            _userName = username
            Do Until CommonClasses.MailSlots.MailSlotWriter.SlotExists(MSOLOutSlotName)
                If Not CommonClasses.MailSlots.MailSlotWriter.SlotExists(MSOLOutSlotName) AndAlso _msolProcess Is Nothing Then
                    'The mailslot does not exist and the method we need has not yet been started by this class.  Start the process and wait for it to come active
                    Dim msolProxyExec As String = String.Empty
                    msolProxyExec = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath), "MSOLProxy.exe")
                    _msolProcess = Process.Start(msolProxyExec, "/msolInstanceID=" & SessionID.ToString)
                    ' Process.Exited is raised only with EnableRaisingEvents set, and that event
                    ' drives MSOLProcessExited.
                    _msolProcess.EnableRaisingEvents = True

                    'Give this proxy 2 seconds to start
                    For i As Integer = 1 To 20
                        Threading.Thread.Sleep(100)
                        If CommonClasses.MailSlots.MailSlotWriter.SlotExists(MSOLOutSlotName) Then Exit For
                    Next
                Else
                    Exit Do
                End If
            Loop
            If Not CommonClasses.MailSlots.MailSlotWriter.SlotExists(MSOLOutSlotName) AndAlso _msolProcess IsNot Nothing Then
                'Some other exception occurred.  Throw an exception instead
                Throw New ApplicationException("Unable to connect or start the Proxy.  The connection name '" & MSOLOutSlotName & "' never became available.")
            End If

            _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Information, 0, "New MSOL Proxy instance started; SessionID: " & SessionID.ToString)
            ' Writer to the worker's slot, plus a reader on this client's own slot for replies.
            ' With StartCallbackListener False, StartListener must be called before any request
            ' that expects a reply.
            _out = New CommonClasses.MailSlots.MailSlotWriter(MSOLOutSlotName, 0)
            _in = New CommonClasses.MailSlots.MailSlotReader(CType(SessionID.ToString, CommonClasses.MailSlots.SlotName))
            If StartCallbackListener Then _in.Start()
            AddRef()
        End Sub

        Public Sub StartListener()
            If Not _in.Started Then _in.Start()
        End Sub

        Public Function ConnectToProxy() As [Return]
            ' The SessionID is used as the caller ID, so the worker sees this client as its
            ' caller.
            Dim m As New Method(Method.Methods.ConnectToProxy, SessionID, True)
            Return DoMethodCall(m)
        End Function

        Public Function ConnectToMSOLPowershell(ByVal username As String, ByVal password As String) As [Return]
            Dim m As New Method(Method.Methods.ConnectToOffice365MSOLPowershell, SessionID, True)
            CType(m.MethodParameters, Dictionary(Of String, Object))("username") = username
            CType(m.MethodParameters, Dictionary(Of String, Object))("password") = password
            ' The username is recorded before the call, whether or not the login then succeeds.
            _userName = username
            Return DoMethodCall(m)
        End Function

        Public Function CallMSOLPowershellCmdlets(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function CallMSOLPowershellCmdlet(m As Method) As [Return]
            Return DoMethodCall(m)

        End Function

        Public Function CallMSOLPowershellScript(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function SetVariable(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function GetVariable(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function ClearVariables(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function ClearVariable(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function RemoveVariable(m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        Public Function CloseMSOLPowershellSession(method As Method) As [Return]
            CloseMSOLPowershellSession = DoMethodCall(method)
            ' The worker exits once its session is closed; until it has, a new connect for the user would join the closing session.
            _msolProcess?.WaitForExit()
        End Function

        Public Function Shutdown(ByVal m As Method) As [Return]
            Return DoMethodCall(m)
        End Function

        ''' <summary>
        ''' Builds a T from a name-to-value dictionary. Each public or non-public instance field and
        ''' property of T whose name matches a key, ignoring case, is set when the value's type fits
        ''' one of the handled shapes. A member that fails is logged and left at its default.
        ''' </summary>
        Private Function ConvertTo(Of T As New)(ByVal sourceValue As Dictionary(Of String, Object)) As T
            Dim ret As New T

            ' Gather a list of fields on the target
            Dim sType As Type = sourceValue.GetType
            Dim tFields As Dictionary(Of String, FieldInfo) = GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            For Each ki As KeyValuePair(Of String, FieldInfo) In tFields
                If sourceValue.ContainsKey(ki.Key) Then
                    Dim v As Object = sourceValue(ki.Key)
                    ' A Nothing value leaves the field at its default.
                    If v Is Nothing Then Continue For
                    Dim vType As Type = v.GetType
                    Try
                        ' Shapes are tried in order. An array goes to an array with a matching
                        ' element type. Any non-string enumerable whose every item fits the
                        ' element type is copied into a new array, so a List(Of Object) holding
                        ' two Strings becomes a 2-element String array. A single fitting value is
                        ' wrapped in a one-element array. Next comes an exact type match, and last
                        ' IList targets, created with their parameterless constructor.
                        If ki.Value.FieldType.IsArray AndAlso vType.IsArray Then
                            If ki.Value.FieldType.GetElementType Is vType.GetElementType Then
                                ki.Value.SetValue(ret, v)
                            ElseIf ki.Value.FieldType.GetElementType.IsAssignableFrom(vType) Then
                                ki.Value.SetValue(ret, v)
                            End If
                        ElseIf ki.Value.FieldType.IsArray _
                            AndAlso TypeOf v Is IEnumerable _
                            AndAlso Not TypeOf v Is String Then

                            ' The first pass checks every item and counts them; the second pass
                            ' copies them only if all of them fit.
                            Dim b As Boolean = True
                            Dim i As Integer = 0
                            For Each oi As Object In CType(v, IEnumerable)
                                If Not ki.Value.FieldType.GetElementType.IsAssignableFrom(oi.GetType) Then
                                    b = False
                                End If
                                i += 1
                            Next
                            If b Then
                                Dim arr As Array = Array.CreateInstance(ki.Value.FieldType.GetElementType, i)
                                Dim c As Integer = 0
                                For Each oi As Object In CType(v, IEnumerable)
                                    arr(c) = oi
                                    c += 1
                                Next

                                ki.Value.SetValue(ret, arr)

                            End If
                        ElseIf ki.Value.FieldType.IsArray _
                                AndAlso ki.Value.FieldType.HasElementType _
                                AndAlso ki.Value.FieldType.GetElementType.IsAssignableFrom(v.GetType) Then

                            Dim arr As Array = Array.CreateInstance(ki.Value.FieldType.GetElementType, 1)
                            arr(0) = v
                            ki.Value.SetValue(ret, arr)
                        ElseIf ki.Value.FieldType.Name = "System.Object" Then
                            ki.Value.SetValue(ret, v)
                        ElseIf ki.Value.FieldType Is v.GetType Then
                            ki.Value.SetValue(ret, v)
                        Else
                            'IList support
                            If GetType(IList).IsAssignableFrom(ki.Value.FieldType) Then
                                'Target field is a list type...
                                Dim targetList As IList = CType(Activator.CreateInstance(ki.Value.FieldType), IList)
                                ' For a generic list, a lone value is added if it fits the first
                                ' type argument. Otherwise the items of an array or of another
                                ' list are added, and for a list only when every item fits.
                                If ki.Value.FieldType.IsGenericType Then
                                    Dim targetGenericArgs As Type() = ki.Value.FieldType.GetGenericArguments
                                    If targetGenericArgs.Length AndAlso targetGenericArgs(0).IsAssignableFrom(vType) AndAlso Not vType.IsArray AndAlso Not GetType(IList).IsAssignableFrom(vType) Then
                                        'The source type is convertable to the underlying type of the target generic list
                                        targetList.Add(v)
                                    ElseIf targetGenericArgs.Length AndAlso vType.HasElementType AndAlso targetGenericArgs(0).IsAssignableFrom(vType.GetElementType) Then
                                        'The source type is an Array of the underlying type of the target generic list and can be added
                                        For Each oi As Object In CType(v, IEnumerable)
                                            targetList.Add(oi)
                                        Next
                                    ElseIf targetGenericArgs.Length AndAlso GetType(IList).IsAssignableFrom(vType) Then
                                        'Extract the elements of each IList element if they are convertable to the target list type...
                                        Dim b As Boolean = True
                                        For Each oi As Object In CType(v, IEnumerable)
                                            If Not targetGenericArgs(0).IsAssignableFrom(oi.GetType) Then
                                                b = False
                                                Exit For
                                            End If
                                        Next
                                        If b Then
                                            For Each oi As Object In CType(v, IEnumerable)
                                                targetList.Add(oi)
                                            Next
                                        End If
                                    End If
                                ElseIf ki.Value.FieldType.HasElementType AndAlso ki.Value.FieldType.GetElementType.IsAssignableFrom(vType) Then
                                    'ALERT!  Targetfieldtype is a non-generic list and v can be added to the list.  Untested code as of yet...
                                    targetList.Add(v)
                                ElseIf ki.Value.FieldType.HasElementType AndAlso vType.HasElementType AndAlso ki.Value.FieldType.GetElementType.IsAssignableFrom(vType.GetElementType) Then
                                    'ALERT!  Targetfieldtype is a non-generic list and v can be added to the list... v can contain multiple list values
                                    For Each oi As Object In CType(v, IEnumerable)
                                        targetList.Add(oi)
                                    Next
                                End If
                                ki.Value.SetValue(ret, targetList)
                            End If
                        End If
                    Catch ex As Exception
                        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                    End Try
                End If
            Next

            ' Take care of properties
            Dim tProps As Dictionary(Of String, PropertyInfo) = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            ' Properties handle fewer shapes than fields: only an array value whose element type
            ' matches, and the Object case.
            For Each ki As KeyValuePair(Of String, PropertyInfo) In tProps
                If sourceValue.ContainsKey(ki.Key) Then
                    Dim v As Object = sourceValue(ki.Key)
                    Dim vType As Type = v.GetType
                    Try
                        If ki.Value.PropertyType.IsArray AndAlso vType.IsArray Then
                            If ki.Value.PropertyType.GetElementType Is vType.GetElementType Then
                                ki.Value.SetValue(ret, v, Nothing)
                            ElseIf ki.Value.PropertyType.GetElementType.IsAssignableFrom(vType) Then
                                ki.Value.SetValue(ret, v, Nothing)
                            End If
                        ElseIf ki.Value.PropertyType.Name = "System.Object" Then
                            ki.Value.SetValue(ret, v, Nothing)
                        End If
                    Catch ex As Exception
                        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                    End Try
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Overload for any source. A dictionary goes to the overload above; otherwise same-named
        ''' fields and properties are copied from the source object, and for array members only when
        ''' the element types are compatible. Property failures here are ignored without logging.
        ''' </summary>
        Private Function ConvertTo(Of T As New)(ByVal sourceValue As Object) As T
            If TypeOf sourceValue Is Dictionary(Of String, Object) Then
                Return ConvertTo(Of T)(CType(sourceValue, Dictionary(Of String, Object)))
            End If
            Dim ret As New T

            ' Gather a list of fields on both source and target
            Dim sType As Type = sourceValue.GetType
            Dim tFields As Dictionary(Of String, FieldInfo) = GetType(T).GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            Dim sFields As Dictionary(Of String, FieldInfo) = sType.GetFields(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            For Each keyValue As KeyValuePair(Of String, FieldInfo) In tFields
                If sFields.ContainsKey(keyValue.Key) Then
                    Dim sfield As FieldInfo = sFields(keyValue.Key)
                    Try
                        If keyValue.Value.FieldType.IsArray AndAlso sfield.FieldType.IsArray Then
                            If keyValue.Value.FieldType.GetElementType Is sfield.FieldType.GetElementType Then
                                keyValue.Value.SetValue(ret, sFields(keyValue.Key).GetValue(sourceValue))
                            ElseIf keyValue.Value.FieldType.GetElementType.IsAssignableFrom(sfield.FieldType.GetElementType) Then
                                keyValue.Value.SetValue(ret, sFields(keyValue.Key).GetValue(sourceValue))
                            End If
                        ElseIf keyValue.Value.FieldType.Name = "System.Object" Then
                            keyValue.Value.SetValue(ret, sFields(keyValue.Key).GetValue(sourceValue))
                        End If
                    Catch ex As Exception
                        _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
                    End Try
                End If
            Next

            ' Take care of properties
            Dim tProps As Dictionary(Of String, PropertyInfo) = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            Dim sProps As Dictionary(Of String, PropertyInfo) = sType.GetProperties(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).ToDictionary(Function(__) __.Name, StringComparer.OrdinalIgnoreCase)
            For Each keyValue As KeyValuePair(Of String, PropertyInfo) In tProps
                If sProps.ContainsKey(keyValue.Key) Then
                    Dim pro As PropertyInfo = sProps(keyValue.Key)
                    Try
                        If keyValue.Value.PropertyType.IsArray AndAlso pro.PropertyType.IsArray Then
                            If keyValue.Value.PropertyType.GetElementType Is pro.PropertyType.GetElementType Then
                                keyValue.Value.SetValue(ret, sProps(keyValue.Key).GetValue(sourceValue, Nothing), Nothing)
                            ElseIf keyValue.Value.PropertyType.GetElementType.IsAssignableFrom(pro.PropertyType.GetElementType) Then
                                keyValue.Value.SetValue(ret, sProps(keyValue.Key).GetValue(sourceValue, Nothing), Nothing)
                            End If
                        ElseIf keyValue.Value.PropertyType.Name = "System.Object" Then
                            keyValue.Value.SetValue(ret, sProps(keyValue.Key).GetValue(sourceValue, Nothing), Nothing)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Sends one request to the worker and, except for Shutdown and CloseMSOLPowershell, blocks
        ''' until the reply with the same MethodID arrives or the timeout passes.
        ''' </summary>
        Private Function DoMethodCall(ByVal m As Method) As [Return]
            SyncLock _methodCallLockers
                ' A fresh lock object per request; a second request with the same MethodID would
                ' replace the first one's object.
                _methodCallLockers(m.MethodID) = New Object
            End SyncLock
            ' The request is written while this lock is held. A reply that arrives quickly
            ' therefore blocks in _in_DataArrived until Monitor.Wait below releases the lock, so
            ' its Pulse cannot come before the wait.
            SyncLock _methodCallLockers(m.MethodID)
                If _out.SlotExists Then
                    Try
                        _out.WriteData(CType(m, Byte()), False)
                    Catch ex As Exception
                        ' If the write fails, Shutdown and CloseMSOLPowershell still report
                        ' success, since the worker is taken to be gone; any other request returns
                        ' the exception as InternalServerError.
                        If m.Method = Method.Methods.Shutdown Then
                            'This is a proxy connection and the process is already exited
                            Return New [Return](GetType(Boolean), Net.HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                        ElseIf m.Method = Method.Methods.CloseMSOLPowershell Then
                            'This is a proxy connection and the process is already exited
                            Return New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                        Else
                            Return New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError, m.MethodID, m.SessionID, ex)
                        End If
                    End Try

                    If m.Method = Method.Methods.Shutdown Then
                        'No reply is awaited for this call
                        Return New [Return](GetType(Boolean), Net.HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                    ElseIf m.Method = Method.Methods.CloseMSOLPowershell Then
                        'No reply is awaited for this call
                        Return New [Return](GetType(Boolean), Net.HttpStatusCode.OK, m.MethodID, m.SessionID, True)
                    Else
                        ' Waits in one-minute slices and appends a line to ProxyClientLog.txt
                        ' after each empty slice. Once the total reaches _msolCallTimeoutSeconds,
                        ' an error Return is given: with 300 that is the fifth empty slice, about
                        ' 5 minutes. A setting under 60 still allows one full minute.
                        Dim TotalWaitSpan As New TimeSpan
                        Do
                            If Not Monitor.Wait(_methodCallLockers(m.MethodID), 60000) Then
                                TotalWaitSpan = TotalWaitSpan.Add(TimeSpan.FromMinutes(1))
                                IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\ProxyClientLog.txt",
                                                      Now.ToString("s") &
                                                      ":: " &
                                                      System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                                      " - Current Method: MSOLProxyClient.DoMethodCall" & vbCrLf &
                                                      vbTab & "Waiting for method call to return..." & vbCrLf & vbCrLf & vbCrLf)
                                'Timeout here
                                If TotalWaitSpan.TotalSeconds >= _msolCallTimeoutSeconds Then
                                    IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\ProxyClientLog.txt",
                                                          Now.ToString("s") &
                                                          ":: " &
                                                          System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                                                                " - Current Method: MSOLProxyClient.DoMethodCall" & vbCrLf &
                                                          vbTab & "Timeout expired waiting for method call to return..." & vbCrLf & vbCrLf & vbCrLf)
                                    Return New [Return](GetType(Exception), Net.HttpStatusCode.InternalServerError,
                                                      m.MethodID, m.SessionID, New Exception("Timeout occurred when waiting for the MSOLProxy to return"))

                                End If
                            Else
                                Exit Do
                            End If
                        Loop
                        ' The lock and the stored reply are removed once the reply has been taken.
                        SyncLock _methodCallLockers
                            _methodCallLockers.Remove(m.MethodID)
                        End SyncLock
                        Dim ret As [Return]
                        SyncLock _methodCallReturns
                            ' The reply handler stores the reply before it pulses, so the reply is
                            ' present here.
                            ret = _methodCallReturns(m.MethodID)
                            _methodCallReturns.Remove(m.MethodID)
                        End SyncLock
                        Return ret
                    End If
                Else
                    ' With the worker's slot gone nothing is sent: Shutdown reports True and every
                    ' other request False, both as ServiceUnavailable.
                    If m.Method = Method.Methods.Shutdown Then
                        'This is a proxy connection and the process is already exited
                        Return New [Return](GetType(Boolean), Net.HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, True)
                    Else
                        Return New [Return](GetType(Boolean), Net.HttpStatusCode.ServiceUnavailable, m.MethodID, m.SessionID, False)
                    End If
                End If
            End SyncLock
        End Function

        ''' <summary>
        ''' A Return is stored under its OriginalMethodID and the waiting DoMethodCall is pulsed. A
        ''' reply with no registered lock throws KeyNotFoundException and is only logged. Anything
        ''' that is not a Return is logged as a warning and dropped.
        ''' </summary>
        Private Sub _in_DataArrived(ByVal Data() As Byte) Handles _in.DataArrived
            Try
                Dim dt As Object = Thaw(Data)
                If TypeOf dt Is [Return] Then
                    Dim r As [Return] = CType(dt, [Return])
                    ' Taking the per-call lock waits until the requester has released it in
                    ' Monitor.Wait, so the stored reply and the pulse reach a thread that is
                    ' already waiting.
                    SyncLock _methodCallLockers(r.OriginalMethodID)
                        SyncLock _methodCallReturns
                            _methodCallReturns(r.OriginalMethodID) = r
                            Monitor.Pulse(_methodCallLockers(r.OriginalMethodID))
                        End SyncLock
                    End SyncLock
                Else
                    _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Warning, 0, "Data arrived from MSOL proxy, but the data was not a 'Return' type.")
                    IO.File.AppendAllText(System.IO.Path.GetDirectoryName(System.Diagnostics.Process.GetCurrentProcess().MainModule.FileName) & "\ProxyLog.txt",
                                          Now.ToString("s") &
                                          ":: " &
                                          System.Diagnostics.Process.GetCurrentProcess.ProcessName &
                                          " - Current Method: ProxyClient.DoMethodCall" & vbCrLf &
                                          vbTab & "Data arrived from MSOL proxy, but the data was not a 'Return' type." & vbCrLf & vbCrLf & vbCrLf)
                End If
            Catch ex As Exception
                _traceLog.TraceEvent(TraceCache, "PowershellProxy", TraceEventType.Error, 0, ex.ToString)
            End Try

        End Sub

        ''' <summary>
        ''' Raised from Process.Exited with this client's SessionID and the worker's process ID.
        ''' </summary>
        Public Event MSOLProcessExited(ByVal SessionID As Guid, ByVal PID As Integer)
        Private Sub _msolProcess_Exited(sender As Object, e As EventArgs) Handles _msolProcess.Exited
            RaiseEvent MSOLProcessExited(SessionID, _msolProcess.Id)
        End Sub
    End Class


End Module
