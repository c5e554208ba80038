Option Explicit On
Option Strict On

Imports System.Collections.ObjectModel
Imports System.Management.Automation
Imports Powershell.PSGraph

Public Class MSOLPowershellProxy

    Implements IDisposable

    ''' <summary>
    ''' These values match PowerShell's AuthenticationMechanism enum, so a cast between the two
    ''' keeps its meaning.
    ''' </summary>
    Public Enum PowershellAuthTypes
        [Default] = 0
        Basic = 1
        Negotiate = 2
        NegotiateWithImplicitCredential = 3
        Credssp = 4
        Digest = 5
        Kerberos = 6
    End Enum

#Region "Private Members"

    Private _creds As PSCredential
    Private _sess As Runspaces.PSSession
    Private _ps As Global.Powershell.PSGraph.Powershell
    Private ReadOnly _readyCheckLocker As New Object
    Private _callerID As Guid
    ''' <summary>
    ''' A new session ID is generated for each instance, independent of the caller ID passed in.
    ''' </summary>
    Private _sessionID As Guid = Guid.NewGuid
    Private _ready As Boolean
    Private disposedValue As Boolean

#End Region

#Region "Public Properties"

    Public ReadOnly Property CallerID As Guid
        Get
            Return Me._callerID
        End Get
    End Property

    Public ReadOnly Property SessionID As Guid
        Get
            Return Me._sessionID
        End Get
    End Property

    Public ReadOnly Property Ready As Boolean
        Get
            ' This is read under the same lock that CloseSession holds while clearing the
            ' flag.
            SyncLock Me._readyCheckLocker
                Return Me._ready
            End SyncLock
        End Get
    End Property

#End Region

#Region "Public Functions"

    '''' <summary>
    '''' Handles CallerID
    '''' </summary>
    '''' <param name="CallerID"></param>
    Public Sub New(CallerID As Guid)
        Me._callerID = CallerID
    End Sub

    ''' <summary>
    ''' Takes an Array of cmdlets and pipes the output of a to b
    ''' </summary>
    ''' <param name="cmdlets"></param>
    ''' <param name="PipeTogether"></param>
    ''' <returns></returns>
    Public Function CallCmdlets(cmdlets As Powershell.CmdLets, PipeTogether As Boolean) As Collection(Of PSObject)
        Dim scr = cmdlets.ToScript
        'Set our VAR to this Scriptvar
        For Each varPair In scr.ScriptVars
            _ps.Variable(varPair.Key) = varPair.Value
        Next
        ' Variables are pushed into the runspace before the script runs and reset to Nothing
        ' afterwards so the next call does not see them. If the script throws, the reset is
        ' skipped and the values stay set.
        Dim returnVar = CallScript(scr.ScriptText)

        'Unset it
        For Each varPair In scr.ScriptVars
            _ps.Variable(varPair.Key) = Nothing
        Next
        Return returnVar
    End Function

    ''' <summary>
    ''' Calls a Single commandlet
    ''' </summary>
    ''' <param name="cmdlet"></param>
    ''' <returns></returns>
    Public Function CallCmdlet(cmdlet As Powershell.CmdLet) As Collection(Of PSObject)
        Dim scr = cmdlet.ToScript
        'Set our VAR to this Scriptvar
        For Each varPair In scr.ScriptVars
            _ps.Variable(varPair.Key) = varPair.Value
        Next
        ' The same set, run and reset order as CallCmdlets applies to a single cmdlet.
        Dim returnVar = CallScript(scr.ScriptText)

        'Unset it
        For Each varPair In scr.ScriptVars
            _ps.Variable(varPair.Key) = Nothing
        Next
        Return returnVar
    End Function

    ''' <summary>
    ''' Calls a script on the Powershell Bridge
    ''' </summary>
    ''' <param name="script"></param>
    ''' <returns></returns>
    Public Function CallScript(script As String) As Collection(Of PSObject)
        ' Only one script runs on the shared bridge at a time, and the warning and error lists
        ' read below belong to this call only while the lock is held.
        SyncLock Me._ps
            Dim logPath As String = AppDomain.CurrentDomain.BaseDirectory & "MSO Script Call Log.txt"
            Dim ScriptLog = Sub(msg As String)
                                ' Logging is opt-in. Creating the file turns it on and
                                ' deleting it turns it off, with no restart, because the check
                                ' runs for every message.
                                If IO.File.Exists(logPath) Then
                                    ' Only write if the logfile is already existing
                                    IO.File.AppendAllText(logPath, $"{DateTime.Now.ToString("s")} :: {msg}" & vbNewLine)
                                End If
                            End Sub
            ScriptLog("Preparing to call script: " & script)
            Dim resultVar As Collection(Of PSObject) = Me._ps.RunScript(script)
            If Me._ps.LastInvocationWarnings.Count <> 0 Then
                For Each warn In Me._ps.LastInvocationWarnings
                    ' Warnings are not logged, as they are also thrown for some normal messages
                Next
            End If
            'Check if errors were thrown
            If Me._ps.LastInvocationErrors.Count <> 0 Then
                If Me._ps.LastInvocationErrors.Count = 1 Then
                    If TypeOf Me._ps.LastInvocationErrors.Item(0) Is Remoting.PSRemotingTransportException OrElse TypeOf Me._ps.LastInvocationErrors.Item(0).InnerException Is Remoting.PSRemotingTransportException Then
                        ' The Remoting Session was broken
                    End If
                    ' A single error is rethrown as its own exception, so callers can catch by
                    ' type, for example a broken remoting session.
                    Throw Me._ps.LastInvocationErrors.Item(0)
                Else
                    ' With two or more errors, all of them are wrapped in one exception so
                    ' none are lost.
                    Throw New Powershell.MultipleErrorsException("Multiple Errors exist from script call.", Me._ps.LastInvocationErrors)
                End If
            End If
            'Return whatever results exist
            Return resultVar
        End SyncLock
    End Function

    ''' <summary>
    ''' Sets a variable in the remote runspace
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function SetVariable(name As String, value As Object) As Boolean
        _ps.Variable(name) = value
        Return True
    End Function

    ''' <summary>
    ''' Gets a variable from the remote runspace
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function GetVariable(name As String, DefaultValue As Object) As Object
        Try
            ' An unset variable, or any failure to read it, returns the supplied default value
            ' instead of raising an exception.
            Return If(_ps.Variable(name), DefaultValue)
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Clears a variable from the remote runspace
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function ClearVariable(name As String) As Boolean
        _ps.Variable(name) = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Removes a variable from the remote runspace
    ''' </summary>
    ''' <param name="name"></param>
    ''' <returns></returns>
    Public Function RemoveVariable(name As String) As Boolean
        _ps.Variable(name) = Nothing
        Return True
    End Function

    ''' <summary>
    ''' Closes the PowerShell Bridge
    ''' </summary>
    Public Sub CloseSession()
        ' Closing when not ready does nothing, so calling it twice is harmless.
        If Not Me.Ready Then Exit Sub
        SyncLock Me._readyCheckLocker
            Me._ps.Dispose()
            Me._ready = False
        End SyncLock
    End Sub

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The session is closed only on the first explicit Dispose. Later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                CloseSession()
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region "Private Functions"

#End Region

End Class
