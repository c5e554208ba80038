Imports System.ComponentModel
Imports System.IO
Imports System.Management.Automation
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
''' <summary>
''' Holds the events loaded from one storage file and a single PowerShell instance that runs all of
''' them in turn.
''' </summary>
Public Class ScriptExecutor
    Private _ps As PowerShell
    Private _scripts As Dictionary(Of String, ScriptEvent)
    Private _scriptsByID As Dictionary(Of String, ScriptEvent)

    Sub New(ByVal ScriptStorageFile As String)
        _scripts = LoadScripts(ScriptStorageFile)
        ' A second lookup keyed by EventID that ignores letter case.
        _scriptsByID = _scripts.Values.ToDictionary(Of String)(Function(evt) evt.EventID, StringComparer.OrdinalIgnoreCase)
        ' With no scripts loaded, _ps stays Nothing and every RunScript call returns immediately.
        If _scripts Is Nothing OrElse _scripts.Count = 0 Then Return
        _ps = PowerShell.Create
        ' Runs once at creation with process scope. Commands and streams are then cleared so the
        ' first RunScript starts empty.
        _ps.AddScript("set-executionpolicy unrestricted -force -scope process")
        _ps.Invoke()
        _ps.Commands.Clear()
        _ps.Streams.ClearStreams()
    End Sub

    ''' <summary>
    ''' Gets the ScriptEvent with a matching EventID.  Returns Nothing if none exist.
    ''' </summary>
    ''' <param name="EventID"></param>
    Default Public ReadOnly Property Script(ByVal EventID As String) As ScriptEvent
        Get
            ' The lookup ignores letter case, and the event found is bound to this executor so its
            ' Run method can reach RunScript.
            If _scripts.ContainsKey(EventID) Then
                Dim scr = _scripts(EventID)
                scr.Executor = Me
                Return scr
            End If
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Returns unless EventEnabled is True. Otherwise it copies each variable into the runspace,
    ''' runs the script and copies the values back out.
    ''' </summary>
    Public Sub RunScript(ByVal script As ScriptEvent)
        If _ps Is Nothing Then Return
        If Not script.EventEnabled.HasValue Then Return
        If Not script.EventEnabled Then Return
        ' The same PowerShell instance is reused, so earlier commands and stream output must be
        ' cleared or they would run and be reported again.
        _ps.Commands.Clear()
        _ps.Streams.ClearStreams()
        For Each var As ScriptVariable In script.AppVariables
            _ps.Runspace.SessionStateProxy.SetVariable(var.Name, var.Value)
        Next
        _ps.AddScript(script.EventScript)
        _ps.Invoke()
        ' Only the first error is rethrown, and the read-back below is skipped, so the variables
        ' keep their values from before the run.
        If _ps.Streams.Error.Count Then
            Throw _ps.Streams.Error(0).Exception
        End If
        For Each var As ScriptVariable In script.AppVariables
            Try
                ' Variables the script removed are skipped. The others are unwrapped from PSObject
                ' and removed from the session so they don't carry into the next script; a failure
                ' on one leaves its Value unchanged.
                Dim varObj = _ps.Runspace.SessionStateProxy.PSVariable.Get(var.Name)
                If varObj Is Nothing Then Continue For
                Dim noncasted = _ps.Runspace.SessionStateProxy.GetVariable(var.Name)
                If TypeOf noncasted Is PSObject Then
                    var.Value = CType(noncasted, PSObject).BaseObject
                Else
                    var.Value = noncasted
                End If
                _ps.Runspace.SessionStateProxy.PSVariable.Remove(varObj.Name)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Reads a package identifier string and an Int32 entry count. Each entry is an Int32 length
    ''' followed by that many encrypted bytes, which are decrypted and then parsed by
    ''' ScriptEvent.FromBytes.
    ''' </summary>
    Public Shared Function LoadScripts(ByVal ScriptStorageFile As String, Optional ByRef ScriptPackageIdentifier As String = "") As Dictionary(Of String, ScriptEvent)
        Dim RET As New Dictionary(Of String, ScriptEvent)(StringComparer.OrdinalIgnoreCase)

        Dim sourcefile As String

        ' A bare name with no backslash is resolved under LocalApplicationData, then CompanyName
        ' and ProductName.
        If Not ScriptStorageFile.Contains("\") Then
            sourcefile = IO.Path.Combine(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), Application.CompanyName & "\" & Application.ProductName), ScriptStorageFile)
        Else
            sourcefile = ScriptStorageFile
        End If


        ' A missing file gives an empty dictionary and leaves ScriptPackageIdentifier as it was
        ' passed in.
        If File.Exists(sourcefile) Then
            Using sr As New IO.BinaryReader(New FileStream(sourcefile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                ScriptPackageIdentifier = sr.ReadString

                Dim Count As Integer = sr.ReadInt32

                For i = 0 To Count - 1
                    Try
                        Dim bytes = sr.ReadBytes(sr.ReadInt32)
                        Dim enc As New Encryption.Symmetric(Encryption.Symmetric.Provider.TripleDES, True)
                        Dim decrypted As Encryption.Data = enc.Decrypt(New Encryption.Data(bytes), _
                                                                       New Encryption.Data(New Guid("00000000-0000-0000-0000-000000000000").ToByteArray))
                        Dim loadedEvent As ScriptEvent = ScriptEvent.FromBytes(decrypted.Bytes)
                        ' An entry whose EventID matches an earlier one, ignoring case, replaces
                        ' it.
                        RET(loadedEvent.EventID) = loadedEvent
                    Catch ex As Exception
                        ' Any failure stops loading and reports the zero-based entry index, with
                        ' the original error wrapped inside.
                        Throw New InvalidDataException("Script entry " & i & " in " & sourcefile & " could not be loaded.", ex)
                    End Try
                Next
            End Using
        End If

        Return RET
    End Function

End Class
