' Launches an executable through VB's Shell with a window style and records the returned process
' id. Start then tries to apply a priority class. When events are enabled, a background thread
' polls for that process and raises HasExited once it can no longer be found. Arguments may be
' changed between Start calls, and each Start launches a new process.
Imports System.IO
Imports System.Threading


Class ProcessStarter

    Private _startTime As DateTime = DateTime.MinValue
    Private _withEvents As Boolean
    Private _exe, _args As String
    Private _pid As Integer
    Private _style As AppWinStyle

    Public Event HasExited(ByVal p As ProcessStarter)

    Public Sub New(ByVal Executable As String, ByVal Style As AppWinStyle, Optional ByVal [WithEvents] As Boolean = False)
        Me.New(Executable, "", Style, [WithEvents])
    End Sub

    Public Sub New(ByVal Executable As String, ByVal Arguments As String, ByVal Style As AppWinStyle, Optional ByVal [WithEvents] As Boolean = False)
        Me._exe = Executable
        Me._args = Arguments
        Me._withEvents = [WithEvents]
        Me._style = Style
    End Sub

    Public ReadOnly Property Executable() As String
        Get
            Return Me._exe
        End Get
    End Property
    Public Property Arguments() As String
        Get
            Return Me._args
        End Get
        Set(ByVal value As String)
            Me._args = value
        End Set
    End Property

    Public Sub Start(Optional ByVal Priority As System.Diagnostics.ProcessPriorityClass = ProcessPriorityClass.Normal)
        ' Shell is outside the Try, so a launch failure propagates to the caller and leaves PID
        ' and StartTime unchanged.
        Me._pid = Shell(Me._exe & " " & Me._args, Me._style)
        Try
            ' If the process has already exited, or its priority cannot be set, this throws; the
            ' watcher still starts (and raises HasExited) and StartTime is still set.
            Try
                System.Diagnostics.Process.GetProcessById(Me._pid).PriorityClass = Priority
            Catch
            End Try
            If Me._withEvents Then
                Dim th As Thread = New Thread(AddressOf thPidExists)
                ' The name makes the watcher identifiable per executable in a debugger's thread
                ' list.
                th.Name = Path.GetFileNameWithoutExtension(Me._exe) & " Existence Checker"
                th.IsBackground = True
                th.Start()
            End If
            ' StartTime stays DateTime.MinValue until a Start call reaches this line.
            Me._startTime = Now
        Catch
        End Try
    End Sub

    Public ReadOnly Property PID() As Integer
        Get
            Return Me._pid
        End Get
    End Property
    Public ReadOnly Property StartTime() As DateTime
        Get
            Return Me._startTime
        End Get
    End Property

    Private Sub thPidExists()
        Try
            ' GetProcessById throws once the process is gone instead of returning Nothing, so the
            ' loop actually ends through the Catch; it checks every 100 ms.
            While Not System.Diagnostics.Process.GetProcessById(Me._pid) Is Nothing
                System.Threading.Thread.Sleep(100)
            End While
        Catch
        End Try
        ' Raised on the watcher thread, so UI handlers must marshal back to their own thread.
        RaiseEvent HasExited(Me)
    End Sub

End Class
