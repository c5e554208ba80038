Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports Powershell


''' <summary>
''' Proxy class used to create and manage execution of commands in a Powershell session.
''' </summary>
''' <remarks></remarks>
Public Class ExchangePowershellProxy
    Implements IDisposable
    Public Enum SessionTypes
        Unknown = 0
        ExchangeOnPrem = 1
        Office365 = 2
    End Enum
    '   - The reason why PSCredential is used for storage of the user credentials:
    '       o mainly for special clear memory implementation of the PSCredential class (despite limitations due to managed memory - GC makes it not fully effective)
    '

    Private _creds As PSCredential
    Private _sess As PSSession


    ''' <summary>
    ''' Each member has an explicit value, so reordering the members does not change their numbers.
    ''' </summary>
    Public Enum PowershellAuthTypes
        [Default] = 0
        Basic = 1
        Credssp = 4
        Digest = 5
        [Kerberos] = 6
        [Negotiate] = 2
        NegotiateWithImplicitCredential = 3
    End Enum
    Private _ps As Global.Powershell.PSBridge
    Private _runspace As Runspace
    Private disposedValue As Boolean
    Private ReadOnly _idleTimeoutSeconds As Integer
    Private _idleTimeLeftSeconds As Integer
    Private ReadOnly _maxCmdletResultSizeKB As Integer
    Private ReadOnly _maximumReceivedObjectSizeKB As Integer
    ''' <summary>
    ''' Created signalled, so calls run until the idle thread resets it for a restart.
    ''' </summary>
    Private ReadOnly _sessionRestartEvent As New System.Threading.ManualResetEvent(True)
    ''' <summary>
    ''' Created signalled; the idle thread resets it and waits on it when no references are left.
    ''' </summary>
    Private ReadOnly _sessionReactivationEvent As New System.Threading.ManualResetEvent(True)
    Private _activeCallCount As Integer
    Private _sessionParameters As New Generic.Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private _sessionCmdletsImported As New List(Of String)
    Private _sessionType As SessionTypes
    Private _thIdleChecker As System.Threading.Thread
    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property
    Private _refCount As Integer = 0
    ''' <summary>
    ''' The reference count.
    ''' </summary>
    ''' <returns>The current reference count.</returns>
    ''' <remarks>
    ''' A reference count is used as the class instance is involved in 
    ''' as many threads as calls it makes.
    ''' </remarks>
    Public ReadOnly Property ReferenceCount As Integer
        Get
            Return _refCount
        End Get
    End Property

    ''' <summary>
    ''' When the count goes up from zero while the session is closed, this wakes the idle thread so
    ''' it rebuilds the session.
    ''' </summary>
    Public Sub AddRef()

        If _refCount = 0 Then


            If Not Ready Then
                _sessionReactivationEvent.Set()
            End If
        End If
        Threading.Interlocked.Increment(_refCount)

    End Sub

    Public Sub ReleaseRef()
        ' Clamped at zero so extra releases cannot leave the count negative.
        If Threading.Interlocked.Decrement(_refCount) < 0 Then
            Threading.Interlocked.Increment(_refCount)
        End If

    End Sub

    Private _sessionRestartPending As Integer
    Private ReadOnly _readyCheckLocker As New Object
    Private _sessionRestartDueToException As Boolean
    Private _serverName As String
    ''' <summary>
    ''' Returns the associated Exchange server name to which powershell is connected to.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ServerName As String
        Get
            Return _serverName
        End Get
    End Property
    Private _username As String
    ''' <summary>
    ''' Returns the username credential associated with the Exchange server connection.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property Username As String
        Get
            Return _username
        End Get
    End Property
    Private _sessionID As Guid
    ''' <summary>
    ''' Returns the associated Powershell-Remote server session ID value.
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property SessionID As Guid
        Get
            Return _sessionID
        End Get
    End Property


    ''' <summary>
    ''' Class constructor
    ''' </summary>
    ''' <param name="username">The username credential to associate with the session.</param>
    ''' <param name="password">The password for the associated username credential to associate with the session.</param>
    ''' <param name="IdleTimeoutSeconds">The idle timeout for the Exchange session creation in seconds.</param>
    ''' <param name="MaximumReceivedDataSizePerCommandKB">The maximum resulting object data size returned as the result of a cmdlet execution in the Powershell-Remote session.</param>
    ''' <param name="MaximumReceivedObjectSizeKB">The maximum resulting object size of objects to be created by the client library when deserializing the results of a comand execution output by the remote host.</param>
    Public Sub New(ByVal username As String, ByVal password As String, Optional ByVal IdleTimeoutSeconds As Integer = 12 * 60 * 60, Optional MaximumReceivedDataSizePerCommandKB As Integer = 0, Optional ByVal MaximumReceivedObjectSizeKB As Integer = 0)

        ' Generated locally for each instance; nothing here reads it from the remote server.
        _sessionID = Guid.NewGuid
        _maximumReceivedObjectSizeKB = MaximumReceivedObjectSizeKB
        _maxCmdletResultSizeKB = MaximumReceivedDataSizePerCommandKB
        ' The plain-text password is turned into a SecureString before it is stored.
        _creds = New PSCredential(username, New Net.NetworkCredential(username, password).SecurePassword)
        _idleTimeoutSeconds = IdleTimeoutSeconds
        ' A new instance starts with one reference, which CloseSession releases.
        AddRef()

    End Sub

    ''' <summary>
    ''' Execute a script in the associated Exchange Powershell session.
    ''' </summary>
    ''' <param name="script">The script to execute.</param>
    Public Function CallScript(script As String) As Collections.ObjectModel.Collection(Of PSObject)


        ' Increment comes after the wait so that the restart loop, which polls this counter, waits
        ' for this call to finish.
        _sessionRestartEvent.WaitOne()
        '   - wait if restart pending has been signaled.
        Threading.Interlocked.Increment(_activeCallCount)

        Try
            ' One script at a time on the session; the Last* error and warning lists refer to the
            ' call made inside this lock.
            SyncLock _ps
                Dim out As Collection(Of PSObject) = _ps.RunScript(script)
                ' Each completed script restarts the idle countdown at the full timeout.
                _idleTimeLeftSeconds = _idleTimeoutSeconds
                If _ps.LastInvocationWarnings.Count <> 0 Then

                    For Each w In _ps.LastInvocationWarnings

                    Next
                End If
                If _ps.LastInvocationErrors.Count <> 0 Then
                    If _ps.LastInvocationErrors.Count <> 0 Then


                        ' One error is rethrown unchanged; two or more are wrapped together in
                        ' MultipleErrorsException. The output is not returned in either case, and
                        ' warnings never throw.
                        If _ps.LastInvocationErrors.Count = 1 Then
                            If TypeOf _ps.LastInvocationErrors(0) Is Remoting.PSRemotingTransportException OrElse TypeOf _ps.LastInvocationErrors(0).InnerException Is Remoting.PSRemotingTransportException Then
                            End If
                            Throw _ps.LastInvocationErrors(0)
                        Else
                            Throw New MultipleErrorsException("Multiple Errors exist from script call.", _ps.LastInvocationErrors)
                        End If


                    End If
                End If
                Return out
            End SyncLock

        Finally
            ' Runs on success and on exception, so a failing script never leaves the counter
            ' raised and stalls a restart.
            Threading.Interlocked.Decrement(_activeCallCount)
        End Try

    End Function


    Public Function SetVariable(name As String, value As Object) As Boolean

        _sessionRestartEvent.WaitOne()
        '   - wait if restart pending has been signaled.
        Threading.Interlocked.Increment(_activeCallCount)
        Try
            ' Returns True whenever the assignment does not throw.
            _ps.Variable(name) = value
            Return True
        Finally

            Threading.Interlocked.Decrement(_activeCallCount)
        End Try

    End Function

    ''' <summary>
    ''' Retrieve a variable value previously set using the SetVariable method.
    ''' </summary>
    ''' <param name="name">The variable name.</param>
    ''' <param name="DefaultValue">The default ( no existent state ) variable value.</param>
    ''' <returns></returns>
    Public Function GetVariable(name As String, ByVal DefaultValue As Object) As Object
        _sessionRestartEvent.WaitOne()
        '   - wait if restart pending has been signaled.
        Threading.Interlocked.Increment(_activeCallCount)
        Try
            Return If(_ps.Variable(name), DefaultValue)
        Catch
            Return DefaultValue
        Finally

            Threading.Interlocked.Decrement(_activeCallCount)
        End Try
    End Function
    ''' <summary>
    ''' Clear the value of a variable defined with SetVariable from the powershell-remote session.
    ''' </summary>
    ''' <param name="name">The name of the variable to clear.</param>
    Public Function ClearVariable(name As String) As Boolean
        _sessionRestartEvent.WaitOne()
        '   - wait if restart pending has been signaled.
        Threading.Interlocked.Increment(_activeCallCount)
        Try
            _ps.Variable(name) = Nothing
            Return True

        Finally

            Threading.Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Remove a variable defined with SetVariable from the powershell-remote session.
    ''' </summary>
    ''' <param name="name">The name of the variable to remove.</param>
    Public Function RemoveVariable(name As String) As Boolean
        _sessionRestartEvent.WaitOne()
        '   - wait if restart pending has been signaled.
        Threading.Interlocked.Increment(_activeCallCount)
        Try
            _ps.Variable(name) = Nothing
            Return True
        Finally

            Threading.Interlocked.Decrement(_activeCallCount)
        End Try
    End Function

    ''' <summary>
    ''' Close the associated power-shell session.
    ''' </summary>
    Public Sub CloseSession()
        ' Does nothing if no session is open, so repeated calls are harmless.
        SyncLock _readyCheckLocker
            If Not _ready Then Exit Sub
            ' Variables are cleared before disconnecting, while _ps can still be used.
            _ps.ClearVariables()

            ' Disconnect is picked by the concrete session type; other types are only disposed.
            If TypeOf _ps Is Global.Powershell.EXOv3.Powershell Then
                CType(_ps, Global.Powershell.EXOv3.Powershell).Disconnect()
            ElseIf TypeOf _ps Is Global.Powershell.EXoP.Powershell Then
                CType(_ps, Global.Powershell.EXoP.Powershell).Disconnect()
            End If

            _ps.Dispose()

            ' Releases the constructor's reference, so after a close the next AddRef starts again
            ' from zero.
            ReleaseRef()
            _ready = False
        End SyncLock
    End Sub
    ''' <summary>
    ''' Thread used to monitor, close and re-create the associated powershell session when idle time out occurs.
    ''' </summary>
    Private Sub IdleExpireRecreate()
        Do
            ' The countdown drops 10 seconds for each 10 second sleep and ends when 10% or less is
            ' left. With the default 43200 seconds it wakes at about 4320 seconds left, after
            ' roughly 38880 idle seconds.
            Do While (_idleTimeLeftSeconds / _idleTimeoutSeconds) > 0.1


                _idleTimeLeftSeconds -= 10
                System.Threading.Thread.Sleep(10000)
            Loop

            ' The thread stops when the session has already been closed, for example by Dispose.
            If Not Ready Then
                '   - Exit the thread if the proxy instance not not ready to be restarted.
                Exit Sub
            End If

            Dim restartEventReactivationRequired As Boolean


            ' With references left, the session is rebuilt at once; with none, the rebuild waits
            ' until AddRef is called again.
            If _refCount <> 0 Then

                If _sessionRestartDueToException Then
                    _sessionRestartDueToException = False
                Else
                End If
                restartEventReactivationRequired = False
            Else

                restartEventReactivationRequired = True
            End If


            '   - Set the restart event - will block all attempts to call into the session instance
            '     until the restart completes and the event is set.
            '   - Wait for no active calls on the session proxy, they must complete before we restart
            '     the session.
            _sessionRestartEvent.Reset()
            ' Polls every 100 ms until all calls that passed the restart gate have finished.
            While Threading.Interlocked.CompareExchange(_activeCallCount, 0, 0)
                Threading.Thread.Sleep(100)
            End While

            ' Closing also releases a reference, which is why the reference count was read before
            ' this point.
            CloseSession()
            If restartEventReactivationRequired Then

                ' Reset first so that the wait blocks until AddRef sets the event after the count
                ' rises from zero.
                _sessionReactivationEvent.Reset()

                _sessionReactivationEvent.WaitOne()

            End If
            RecreateSession()


            ' Rebuilding counts as activity, so the countdown starts again at full length.
            _idleTimeLeftSeconds = _idleTimeoutSeconds
            '   - Set restart done event.
            _sessionRestartEvent.Set()
        Loop

    End Sub

    ''' <summary>
    ''' Create Powershell Remote session.
    ''' </summary>
    Private Sub RecreateSession()
        ' Ready becomes True only after Connect succeeds; on failure the error is written to the
        ' console and rethrown, and _ready stays False.
        Try
            SyncLock _readyCheckLocker
                Dim psi As New Global.Powershell.EXOv3.Powershell(New HeadlessPowershellHost(_creds), Global.Powershell.SessionOptions.SkipChecks)
                psi.Connect(New String() {})
                _ps = psi
                ' Clears the disposed flag so that a later Dispose closes this new session.
                disposedValue = False
                _ready = True
            End SyncLock
        Catch ex As Exception
            Console.WriteLine("Error @ ConnectRemote: " + ex.ToString)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Connect to Microsoft Office365 Exchange Online powershell interface.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ConnectOffice365Powershell(ParamArray CmdletsToImport() As String)

        Try
            Dim psi As New Global.Powershell.EXOv3.Powershell(New HeadlessPowershellHost(_creds), Global.Powershell.SessionOptions.SkipChecks)
            psi.Connect(CmdletsToImport)
            _ps = psi
            ' Set only after Connect returns, so a failed connect leaves Ready and _ps as they
            ' were.
            _ready = True


        Catch ex As Exception
            Console.WriteLine("Error @ ConnectRemote: " + ex.ToString)
            Throw
        End Try


    End Sub
    ''' <summary>
    ''' Connect to a Microsoft Exchange Server powershell interface.
    ''' </summary>
    ''' <remarks>(Session instance properties altered: _ready, _ps, _serverName)</remarks>
    Public Sub ConnectExchangePowershell(ByVal serverName As String, ByVal UseSSL As Boolean, ByVal authType As AuthenticationMechanism, ParamArray CmdletsToImport() As String)
        ' One session per instance: a second connect while ready throws instead of replacing the
        ' open session.
        If Ready Then
            '   - Instances of this class have only one session associated during the complete lifetime of the instance!!
            Throw New System.Management.Automation.InvalidPowerShellStateException("There is already an active session associated with this instance of this class.")
        End If

        Try
            Dim psi As New Global.Powershell.EXoP.Powershell(New HeadlessPowershellHost(_creds), Global.Powershell.SessionOptions.SkipChecks)
            psi.Connect(New Net.NetworkCredential, serverName, UseSSL, authType, CmdletsToImport)
            _ps = psi
            ' _serverName and _ready are set only after Connect succeeds.
            _serverName = serverName
            _ready = True


        Catch ex As Exception
            Console.WriteLine("Error @ ConnectRemote: " + ex.ToString)
            Throw
        End Try
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes a second Dispose do nothing; CloseSession also returns early when no
        ' session is open.
        If Not disposedValue Then
            If disposing Then
                CloseSession()
            End If


            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    Private _ready As Boolean
    ''' <summary>
    ''' associated Powershell-Remote session instance state.
    ''' </summary>
    ''' <value>True - ready for use; False - not ready for use.</value>
    ''' <returns></returns>
    Public ReadOnly Property Ready As Boolean
        Get
            ' Read under the same lock that CloseSession and RecreateSession hold, so a caller
            ' never sees a state halfway through a change.
            SyncLock _readyCheckLocker
                Return _ready
            End SyncLock

        End Get
    End Property
End Class
