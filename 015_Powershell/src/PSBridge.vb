#If NETFRAMEWORK Then
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Collections.ObjectModel
Imports Microsoft.Win32
Imports System.Threading
Imports SettingsManager
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Diagnostics

Public Class PSBridge
    Implements IDisposable
    Private Delegate Sub d_HostWriteMessage(message As String, Category As TraceEventType)

    Public Shared ReadOnly Property Settings As New UserProductSettings
    ''' <summary>
    ''' Shared by all PSBridge instances.
    ''' </summary>
    Public Shared Property ExecutionPolicy As ExecutionPolicy = ExecutionPolicy.Bypass
    Public Shared ReadOnly Property ExecutionSyncLocker As New Object()

    Private _shells As ThreadLocal(Of System.Management.Automation.PowerShell)
    Private _iss As InitialSessionState
    Private _rsp As RunspacePool
    Private _startupScript As String
    Private _host As PSHost
    Private _writeMessageEvent As EventInfo
    Private _writeMessageHandler As [Delegate]


    Public Sub New()
        Me.New({}, "", Nothing, Nothing)
    End Sub
    Public Sub New(ParamArray startupModules As String())
        Me.New(startupModules, "", Nothing, Nothing)
    End Sub
    Public Sub New(startupModules As IEnumerable(Of String), startupVariables As Dictionary(Of String, Object))
        Me.New(startupModules, "", startupVariables, Nothing)
    End Sub
    Public Sub New(startupVariables As Dictionary(Of String, Object))
        Me.New({}, "", startupVariables, Nothing)
    End Sub
    Public Sub New(initializationScript As String)
        Me.New({}, initializationScript, Nothing, Nothing)
    End Sub
    Public Sub New(host As PSHost)
        Me.New({}, "", Nothing, host)
    End Sub
    Public Sub New(host As PSHost, ParamArray startupModules As String())
        Me.New(startupModules, "", Nothing, host)
    End Sub
    Public Sub New(startupModules As IEnumerable(Of String), startupVariables As Dictionary(Of String, Object), host As PSHost)
        Me.New(startupModules, "", startupVariables, host)
    End Sub
    Public Sub New(startupVariables As Dictionary(Of String, Object), host As PSHost)
        Me.New({}, "", startupVariables, host)
    End Sub
    Public Sub New(initializationScript As String, host As PSHost)
        Me.New({}, initializationScript, Nothing, host)
    End Sub

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New(startupModules As IEnumerable(Of String), startupScript As String, startupVariables As Dictionary(Of String, Object), host As PSHost)

        'check to make sure Powershell is installed and accessible
        Using powershellv3 As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\PowerShell\3\PowerShellEngine")
            ' The check runs before any session state is built, so no shell is ever created on
            ' a machine without Windows PowerShell 5.
            If powershellv3 IsNot Nothing Then
                Dim PowershellVersion As String = powershellv3.GetValue("PowerShellVersion", "0.0.0.0")
                If Not PowershellVersion.StartsWith("5") Then
                    Throw New PlatformNotSupportedException($"Powershell version 5.0 or higher is required by the PSBridge and its components.  Current Powershell library is version {PowershellVersion}.")
                End If
            Else
                Throw New PlatformNotSupportedException($"Powershell version 5.0 or higher is required by the PSBridge and its components.  Current Powershell library is version unknown or is not installed.")
            End If
        End Using

        'set up startup variables, supplied from constructor
        _StartupVariables = startupVariables

        'initialize invocation error collection
        _LastInvocationErrors = New List(Of Exception)
        _LastInvocationWarnings = New List(Of String)
        _LastVerboseMessages = New List(Of String)

        'save the startup script
        _startupScript = startupScript

        'set up the shared initial session state
        _iss = InitialSessionState.CreateDefault
        ' Modules go into the shared InitialSessionState, so each new runspace imports them
        ' when it opens.
        If startupModules IsNot Nothing AndAlso startupModules.Any Then
            _iss.ImportPSModule(startupModules.ToArray)
        End If
        ' A nonzero Count converts to True. An empty or missing dictionary adds nothing.
        If startupVariables IsNot Nothing AndAlso startupVariables.Count Then
            For Each Variable As KeyValuePair(Of String, Object) In startupVariables
                ' The variable's description is set to its own name.
                _iss.Variables.Add(New SessionStateVariableEntry(Variable.Key, Variable.Value, Variable.Key))
            Next
        End If

        'set up the threadlocal powershell instances
        _shells = New ThreadLocal(Of System.Management.Automation.PowerShell)(Function()
                                                                                  'get all the modules that are in the existing shells
                                                                                  Dim existingModules As New Dictionary(Of String, PSModuleInfo)(StringComparer.OrdinalIgnoreCase)
                                                                                  ' Enumerating Values of other threads needs
                                                                                  ' trackAllValues (the True argument below). A new
                                                                                  ' shell copies whatever modules and variables the
                                                                                  ' shells already built have, so shells created later
                                                                                  ' on other threads match them.
                                                                                  For Each existingPS In _shells.Values
                                                                                      For Each module_info In Me.RunScriptInternalOfType(Of PSModuleInfo)(existingPS, "get-Module")
                                                                                          existingModules(module_info.Name) = module_info
                                                                                      Next
                                                                                  Next
                                                                                  Dim existingVariables As New Dictionary(Of String, PSVariable)(StringComparer.OrdinalIgnoreCase)
                                                                                  For Each existingPs In _shells.Values
                                                                                      For Each var_info In Me.RunScriptInternalOfType(Of PSVariable)(existingPs, "Get-Variable")
                                                                                          existingVariables(var_info.Name) = var_info
                                                                                      Next
                                                                                  Next

                                                                                  Dim ps As System.Management.Automation.PowerShell = System.Management.Automation.PowerShell.Create
                                                                                  If _host IsNot Nothing Then
                                                                                      ps.Runspace = RunspaceFactory.CreateRunspace(_host, _iss)
                                                                                  Else
                                                                                      ps.Runspace = RunspaceFactory.CreateRunspace(_iss)
                                                                                  End If
                                                                                  ' The shared ExecutionPolicy is read each time a
                                                                                  ' shell is created. Changing it later affects only
                                                                                  ' shells built after the change.
                                                                                  ps.Runspace.InitialSessionState.ExecutionPolicy = ExecutionPolicy
                                                                                  ps.Runspace.Open()
                                                                                  Dim ErrorObj = ps.Runspace.SessionStateProxy.GetVariable("error")
                                                                                  If TypeOf ErrorObj Is ErrorRecord Then
                                                                                      Throw DirectCast(ErrorObj, ErrorRecord).Exception
                                                                                  End If

                                                                                  '===== all modules, variables, should now be available

                                                                                  'ensure any modules that may already be
                                                                                  For Each currentModule In Me.RunScriptInternalOfType(Of PSModuleInfo)(ps, "get-Module")
                                                                                      ' Modules already loaded in the new shell are
                                                                                      ' removed from the list, so only missing ones are
                                                                                      ' imported.
                                                                                      If existingModules.ContainsKey(currentModule.Name) Then existingModules.Remove(currentModule.Name)
                                                                                  Next

                                                                                  'import all missing modules from previous instances
                                                                                  ps.Runspace.SessionStateProxy.SetVariable("modules_to_import___", existingModules.Values)
                                                                                  ' This goes through CallScriptInternal, so import
                                                                                  ' failures are collected in LastInvocationErrors and
                                                                                  ' thrown only when ThrowInvocationErrors is set.
                                                                                  CallScriptInternal(ps, "foreach ($mod in $modules_to_import___){import-module $mod}")
                                                                                  ps.Runspace.SessionStateProxy.PSVariable.Remove("modules_to_import___")

                                                                                  'ensure any variables that may already be
                                                                                  For Each currentVariable In Me.RunScriptInternalOfType(Of PSVariable)(ps, "Get-Variable")
                                                                                      If existingVariables.ContainsKey(currentVariable.Name) Then existingVariables.Remove(currentVariable.Name)
                                                                                  Next

                                                                                  'import all missing variables from previous instances
                                                                                  ps.Runspace.SessionStateProxy.SetVariable("vars_to_import___", existingVariables.Values)
                                                                                  ' Only names and values are copied, not variable
                                                                                  ' options or scopes. Variables the new shell already
                                                                                  ' has keep their own values.
                                                                                  CallScriptInternal(ps, "foreach ($var in $vars_to_import___){set-variable -name $var.name -value $var.value}")
                                                                                  ps.Runspace.SessionStateProxy.PSVariable.Remove("vars_to_import___")

                                                                                  ' The startup script runs after the copied modules
                                                                                  ' and variables are in place, so it can override
                                                                                  ' them.
                                                                                  If Not String.IsNullOrEmpty(_startupScript) Then
                                                                                      CallScriptInternal(ps, _startupScript)
                                                                                  End If
                                                                                  Return ps
                                                                              End Function, True)

        ' _host is assigned after the ThreadLocal is built. The factory reads _host only when
        ' a thread first touches _shells.Value, so shells created after this constructor get
        ' the host.
        _host = host
        ' The host is matched by type name and its WriteMessage event is wired through
        ' reflection. CreateDelegate binds by method name and throws if HostWriteMessage does
        ' not match the event's handler type.
        If host?.GetType.Name = "HeadlessPowershellHost" Then
            Dim hostType As Type = host.GetType()
            _writeMessageEvent = hostType.GetEvent("WriteMessage")
            _writeMessageHandler = System.Delegate.CreateDelegate(_writeMessageEvent.EventHandlerType, Me, "HostWriteMessage")
            _writeMessageEvent.AddEventHandler(host, _writeMessageHandler)
        End If
    End Sub

    ''' <summary>
    ''' This is called after the current powershell instance is fully loaded and stored as the thread's shell, and it is now safe to call methods on it.
    ''' Overriding classes can use this as an indication that the current thread's shell instance has been fully loaded and is safe to call functions from.
    ''' </summary>
    Protected Overridable Sub ShellStartup()
        'override in classes
    End Sub

    ''' <summary>
    ''' The current thread's shell. A thread's first access builds it and then calls ShellStartup.
    ''' </summary>
    Private ReadOnly Property CurrentShell As System.Management.Automation.PowerShell
        Get
            If _shells.IsValueCreated Then Return _shells.Value
            Dim ps = _shells.Value
            Me.ShellStartup()
            Return ps
        End Get
    End Property

    ''' <summary>
    ''' The SessionState of the current thread, exposing an object model similar to a host's internal variable store.
    ''' </summary>
    Public ReadOnly Property SessionState As SessionStateProxy
        Get
            ' The first access on a thread without a shell builds one through the factory,
            ' including the startup script.
            Return CurrentShell.Runspace.SessionStateProxy
        End Get
    End Property

    ''' <summary>
    ''' The connection state of the current thread's powershell runspace.
    ''' </summary>
    Public ReadOnly Property ConnectionState As RunspaceState
        Get
            Return CurrentShell.Runspace.RunspaceStateInfo.State
        End Get
    End Property

    ''' <summary>
    ''' The connection info of the current thread's powerhsell runspace.
    ''' </summary>
    Public ReadOnly Property ConnectionInfo As RunspaceConnectionInfo
        Get
            Return CurrentShell.Runspace.ConnectionInfo
        End Get
    End Property

    ''' <summary>
    ''' This is called when the shell's host raises a message event.
    ''' </summary>
    ''' <param name="message">the message to send</param>
    ''' <param name="Category">
    ''' The trace type category that matches the destination stream:
    ''' <list type="table">
    ''' <item>
    ''' <term><see cref="TraceEventType.Verbose" /></term>
    ''' <description>The message is sent to the Information stream</description>
    ''' </item>
    ''' <item>
    ''' <term><see cref="TraceEventType.Information" /></term>
    ''' <description>The message is sent to the Information stream</description>
    ''' </item>
    ''' <item>
    ''' <term><see cref="TraceEventType.Warning" /></term>
    ''' <description>The message is sent to the Warning stream</description>
    ''' </item>
    ''' <item>
    ''' <term><see cref="TraceEventType.Error" /> or <see cref="TraceEventType.Critical"/></term>
    ''' <description>The message is sent to the Error stream</description>
    ''' </item>
    ''' </list>
    ''' </param>
    Private Sub HostWriteMessage(message As String, Category As TraceEventType)
        ' Messages arriving on a thread with no shell are dropped rather than building a shell
        ' just to hold them.
        If Not _shells.IsValueCreated Then Exit Sub
        Select Case Category
            Case TraceEventType.Information, TraceEventType.Verbose
                ' Failures to add a record are ignored, so a host message never raises an
                ' exception back into the host.
                Try
                    _shells.Value.Streams.Information.Add(New InformationRecord(message, _shells.Value.Runspace.Name))
                Catch ex As Exception
                End Try
            Case TraceEventType.Warning
                Try
                    _shells.Value.Streams.Warning.Add(New WarningRecord(message))
                Catch ex As Exception
                End Try
            Case TraceEventType.Critical, TraceEventType.Error
                Try
                    ' The error id is the message hash in hex. Equal texts share one id, so
                    ' the id does not tell separate occurrences apart.
                    _shells.Value.Streams.Error.Add(New ErrorRecord(New Exception(message), message.GetHashCode.ToString("X"), ErrorCategory.FromStdErr, Nothing))
                Catch ex As Exception
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' If true, exceptions during CallScript* and RunScript* calls will be thrown instead of being caught and added to the LastInvocationErrors collection.
    ''' </summary>
    Public Property ThrowInvocationErrors As Boolean

    ''' <summary>
    ''' Prepares the shell for a subsequent call by clearing commands and output streams, as well as clearing LastInvocationErrors, LastInvocationWarnings and LastVerboseMessages.
    ''' </summary>
    Private Sub CleanPS(ps As System.Management.Automation.PowerShell)
        ' Commands are cleared so AddScript starts a new pipeline instead of appending to the
        ' previous call's commands.
        ps.Commands.Clear()
        ps.Streams.ClearStreams()
        ' These lists belong to the PSBridge, not to a thread's shell. Every call on any
        ' thread clears them, including the helper calls made while a new shell is being
        ' built.
        Me.LastInvocationErrors.Clear()
        Me.LastInvocationWarnings.Clear()
        Me.LastVerboseMessages.Clear()
    End Sub

    ''' <summary>
    ''' A collection of exception objects thrown during invocations on the current powershell instance.
    ''' </summary>
    Public ReadOnly Property LastInvocationErrors As List(Of Exception)

    ''' <summary>
    ''' A collection of warning messages written during invocations on the current powershell instance.
    ''' </summary>
    Public ReadOnly Property LastInvocationWarnings As List(Of String)

    ''' <summary>
    ''' Collection of verbose messages from the current powershell instance.
    ''' </summary>
    Public ReadOnly Property LastVerboseMessages As List(Of String)

    ''' <summary>
    ''' Log method invocations to the Trace.TraceInformation stream.
    ''' </summary>
    Public Property LogScriptCalls As Boolean

    ''' <summary>
    ''' Invokes a powershell script or command without returning any output.
    ''' </summary>
    ''' <param name="script">The powershell script or command to run.</param>
    Public Sub CallScript(script As String)
        If Me.LogScriptCalls Then
            ' Only the type and method name are logged, never the script or its parameters.
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        ' Reading CurrentShell here builds this thread's shell, if it has none yet, before
        ' the script runs.
        CallScriptInternal(CurrentShell, script, Nothing)
    End Sub

    ''' <summary>
    ''' Invokes a powershell command without returning any output.
    ''' </summary>
    ''' <param name="cmdName">The powershell command to run</param>
    ''' <param name="parameters">A hashtable that maps names to parameter values</param>
    Public Sub CallScript(cmdName As String, parameters As Hashtable)
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        CallScriptInternal(CurrentShell, cmdName, parameters)
    End Sub

    ''' <summary>
    ''' Invokes a powershell command without returning any output.
    ''' </summary>
    ''' <param name="cmdName">The powershell command to run</param>
    ''' <param name="params">Tuples (name/value) that map names to parameter values</param>
    Public Sub CallScript(cmdName As String, ParamArray params As (name As String, value As Object)())
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        ' A nonzero Length converts to True. With no tuples the command runs without a splat.
        ' For a duplicate name the last value wins.
        If params IsNot Nothing AndAlso params.Length Then
            Dim ptable As New Hashtable
            For Each p In params
                ptable(p.name) = p.value
            Next
            CallScriptInternal(CurrentShell, cmdName, ptable)
        Else
            CallScriptInternal(CurrentShell, cmdName, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Internal worker routine for PS.CallScript(string)
    ''' </summary>
    Private Sub CallScriptInternal(ps As System.Management.Automation.PowerShell, script As String, Optional params As Hashtable = Nothing)
        SyncLock ps
            CleanPS(ps)
            ' The unique name keeps concurrent or nested calls from sharing a splat variable. For
            ' cmdName "Get-Item" and parameters {Path="C:\"} the script becomes "Get-Item @__<32
            ' hex digits>__". The splat attaches only to the last command in the text, so a
            ' multi-statement script passes the parameters to its final command alone.
            Dim paramsName As String = $"__{Guid.NewGuid.ToString("n")}__"
            If params IsNot Nothing Then
                ' Me.Variable writes to the current thread's shell, not to ps. This only reaches
                ' the shell being invoked because every caller that passes params also passes
                ' CurrentShell. The name is also recorded in _variableNames until the Finally
                ' block removes it.
                Me.Variable(paramsName) = params
                ps.AddScript(script & " @" & paramsName)
            Else
                ps.AddScript(script)
            End If

            Try
                ps.Invoke()
                ' CaptureStreams sits inside the Try so a thrown error record passes through the
                ' same catch and ThrowInvocationErrors handling as an Invoke failure.
                CaptureStreams(ps)
            Catch ex As Exception
                Me.LastInvocationErrors.Add(ex)
                If Me.ThrowInvocationErrors Then
                    ' The Finally block still removes the splat variable when the exception is
                    ' rethrown.
                    Throw
                End If
            Finally
                If params IsNot Nothing Then
                    Me.Variable(paramsName) = Nothing
                End If
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Invokes a powershell script or command and returns the results.
    ''' </summary>
    ''' <typeparam name="ReturnType">The data type of the returned values</typeparam>
    ''' <param name="script">The powershell script or command to run.</param>
    ''' <returns>
    ''' <para>
    ''' Returns a list of values of the data type <typeparamref name="ReturnType"/>.
    ''' </para>
    ''' </returns>
    Public Function GetValuesOfType(Of ReturnType)(script As String) As IEnumerable(Of ReturnType)
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        Return RunScriptInternalOfType(Of ReturnType)(CurrentShell, script)
    End Function

    ''' <summary>
    ''' Internal worker routing for PS.GetValuesOfType
    ''' </summary>
    Private Function RunScriptInternalOfType(Of ReturnType)(ps As System.Management.Automation.PowerShell, script As String) As IEnumerable(Of ReturnType)
        SyncLock ps
            CleanPS(ps)
            ps.AddScript(script)
            Dim lst As New List(Of ReturnType)
            Try

                Dim OutputCollection As Collection(Of PSObject) = ps.Invoke
                CaptureStreams(ps)

                If OutputCollection.Count Then
                    For Each OutputItem In OutputCollection
                        If TypeOf CObj(OutputItem) Is ReturnType Then
                            lst.Add(CType(CObj(OutputItem), ReturnType))
                        Else
                            Dim OutputBaseObject As Object = OutputItem.BaseObject
                            If TypeOf OutputBaseObject Is ReturnType Then
                                lst.Add(CType(OutputBaseObject, ReturnType))
                            Else
                                If GetType(ReturnType).IsAssignableFrom(OutputBaseObject.GetType) Then
                                    lst.Add(CType(OutputBaseObject, ReturnType))
                                ElseIf TypeOf OutputBaseObject Is IEnumerable Then
                                    For Each obj In OutputBaseObject
                                        If TypeOf obj Is ReturnType Then
                                            lst.Add(CType(obj, ReturnType))
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
            Catch ex As Exception
                If Me.LastInvocationErrors.Count Then
                    ' The identity check keeps one exception from being listed twice when it was
                    ' already collected earlier in this call.
                    If Not Me.LastInvocationErrors.Any(Function(__) __ Is ex) Then
                        Me.LastInvocationErrors.Add(ex)
                    End If
                Else
                    Me.LastInvocationErrors.Add(ex)
                End If
                If Me.ThrowInvocationErrors Then
                    Throw
                End If
            End Try
            ' On a swallowed failure this returns the list built so far, which is empty when
            ' Invoke or CaptureStreams failed. It never returns Nothing.
            Return lst
        End SyncLock
    End Function

    ''' <summary>
    ''' Invokes a powershell script or command and returns the first output value.
    ''' </summary>
    ''' <typeparam name="ReturnType">The data type of the first output value</typeparam>
    ''' <param name="script">The powershell script or command to run.</param>
    ''' <returns>
    ''' Returns a value of the data type <typeparamref name="ReturnType"/>.
    ''' </returns>
    Public Function GetFirstValueOfType(Of ReturnType)(script As String) As ReturnType
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        Return RunScriptInternal(Of ReturnType)(CurrentShell, script)
    End Function

    ''' <summary>
    ''' Internal worker routine for PS.GetFirstValueOfType
    ''' </summary>
    Private Function RunScriptInternal(Of ReturnType)(ps As System.Management.Automation.PowerShell, script As String) As ReturnType
        SyncLock ps
            CleanPS(ps)
            ps.AddScript(script)
            Try
                Dim OutputCollection As Collection(Of PSObject) = ps.Invoke
                CaptureStreams(ps)
                If OutputCollection.Count Then
                    ' Return Nothing yields the default of ReturnType. For Integer that is 0, so
                    ' null output, empty output and unconvertible output all look the same as a
                    ' real 0.
                    If OutputCollection(0) Is Nothing Then Return Nothing
                    If OutputCollection(0).IsNull Then Return Nothing
                    If TypeOf CObj(OutputCollection(0)) Is ReturnType Then
                        Return CType(CObj(OutputCollection(0)), ReturnType)
                    End If
                    Dim OutputBaseObject As Object = OutputCollection(0).BaseObject
                    If OutputBaseObject Is Nothing Then Return Nothing
                    If TypeOf OutputBaseObject Is ReturnType Then
                        Return CType(OutputBaseObject, ReturnType)
                    End If
                    If GetType(ReturnType).IsAssignableFrom(OutputBaseObject.GetType) Then
                        Return CType(OutputBaseObject, ReturnType)
                    End If
                    If TypeOf OutputBaseObject Is IEnumerable Then
                        ' Only the first element is tested. Exit For stops after one pass, so
                        ' @(1,"a") read as String skips this path and the String fallback below
                        ' returns "1".
                        For Each obj In OutputBaseObject
                            If TypeOf obj Is ReturnType Then
                                Return CType(obj, ReturnType)
                            End If
                            Exit For
                        Next
                        ' For String, the first element of an enumerable is turned into text, and
                        ' a null first element gives "". An empty enumerable falls through to
                        ' Return Nothing. A plain string output was already returned above, before
                        ' this branch.
                        If GetType(ReturnType) Is GetType(String) Then
                            For Each item In OutputBaseObject
                                If item IsNot Nothing Then
                                    Return CType(CObj(item.ToString), ReturnType)
                                Else
                                    Return CType(CObj(String.Empty), ReturnType)
                                End If
                            Next
                        End If
                    ElseIf GetType(ReturnType) Is GetType(String) Then
                        ' A non-enumerable output is converted for String with ToString, so 42
                        ' becomes "42". Other mismatched types return Nothing.
                        Return CType(CObj(OutputBaseObject.ToString), ReturnType)
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                If Me.LastInvocationErrors.Count Then
                    If Not Me.LastInvocationErrors.Any(Function(__) __ Is ex) Then
                        Me.LastInvocationErrors.Add(ex)
                    End If
                Else
                    Me.LastInvocationErrors.Add(ex)
                End If
                If Me.ThrowInvocationErrors Then
                    Throw
                End If
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Invokes a powershell script or command and returns all output values.
    ''' </summary>
    ''' <param name="script">The powershell script or command to run</param>
    ''' <returns>
    ''' Returns a <see cref="Collection(Of PSObject)" />
    ''' </returns>
    Public Function RunScript(script As String) As Collection(Of PSObject)
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        Return RunScriptInternal(CurrentShell, script)
    End Function

    ''' <summary>
    ''' Invokes a powershell script or command and returns all output values.
    ''' </summary>
    ''' <param name="cmdName">The powershell script or command to run</param>
    ''' <param name="parameters">A hashtable that maps names to parameter values.</param>
    ''' <returns>
    ''' Returns a <see cref="Collection(Of PSObject)" />
    ''' </returns>
    Public Function RunScript(cmdName As String, parameters As Hashtable) As Collection(Of PSObject)
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        Return RunScriptInternal(CurrentShell, cmdName, parameters)
    End Function

    ''' <summary>
    ''' Invokes a powershell script or command and returns all output values.
    ''' </summary>
    ''' <param name="cmdName">The powershell script or command to run</param>
    ''' <param name="params">A list of tuples (name/value) that map names to parameter values.</param>
    ''' <returns>
    ''' Returns a <see cref="Collection(Of PSObject)" />
    ''' </returns>
    Public Function RunScript(cmdName As String, ParamArray params As (name As String, value As Object)()) As Collection(Of PSObject)
        If Me.LogScriptCalls Then
            Trace.TraceInformation($"[{Me.GetType.Name}.{System.Reflection.MethodBase.GetCurrentMethod.Name}]: ")
        End If
        If params IsNot Nothing AndAlso params.Length Then
            Dim ptable As New Hashtable
            For Each p In params
                ptable(p.name) = p.value
            Next
            Return RunScriptInternal(CurrentShell, cmdName, ptable)
        Else
            Return RunScriptInternal(CurrentShell, cmdName)
        End If
    End Function

    ''' <summary>
    ''' Internal worker routine for PS.RunScript(string, Hashtable)
    ''' </summary>
    Private Function RunScriptInternal(ps As System.Management.Automation.PowerShell, script As String, Optional params As Hashtable = Nothing) As Collection(Of PSObject)
        SyncLock ps
            CleanPS(ps)
            Dim paramsName As String = $"__{Guid.NewGuid.ToString("n")}__"
            If params IsNot Nothing Then
                Me.Variable(paramsName) = params
                ps.AddScript(script & " @" & paramsName)
            Else
                ps.AddScript(script)
            End If
            Try
                ' The result is returned before Finally removes the splat variable. On a swallowed
                ' failure the function falls through and returns Nothing, so callers must check
                ' for null.
                Dim result = ps.Invoke
                CaptureStreams(ps)
                Return result
            Catch ex As Exception
                If Me.LastInvocationErrors.Count Then
                    If Not Me.LastInvocationErrors.Any(Function(__) __ Is ex) Then
                        Me.LastInvocationErrors.Add(ex)
                    End If
                Else
                    Me.LastInvocationErrors.Add(ex)
                End If
                If Me.ThrowInvocationErrors Then
                    Throw
                End If
            Finally
                If params IsNot Nothing Then
                    Me.Variable(paramsName) = Nothing
                End If
            End Try
        End SyncLock
    End Function

    ''' <summary>
    ''' Processes output from all streams in the current powershell instance.
    ''' </summary>
    Private Sub CaptureStreams(ps As System.Management.Automation.PowerShell)
        If ps.Streams.Error.Count Then
            ' When throwing, only the first error record's exception is raised, before
            ' AddRange runs, so the catch in the caller adds it once. Warnings and verbose
            ' messages from that call are not captured.
            If Me.ThrowInvocationErrors Then
                Throw ps.Streams.Error(0).Exception
            End If
            Me.LastInvocationErrors.AddRange(ps.Streams.[Error].Select(Function(__) __.Exception))
        End If
        If ps.Streams.Warning.Count Then
            Me.LastInvocationWarnings.AddRange(ps.Streams.Warning.Select(Function(__) __.Message))
        End If
        If ps.Streams.Verbose.Count Then
            Me.LastVerboseMessages.AddRange(ps.Streams.Verbose.Select(Function(__) __.Message))
        End If
        If ps.Streams.Information.Count Then
            ' Information records are stored as text in LastVerboseMessages, next to verbose
            ' messages. Host Information and Verbose messages routed by HostWriteMessage end
            ' up here as well. Debug and Progress streams are not read.
            Me.LastVerboseMessages.AddRange(ps.Streams.Information.Select(Function(__) Convert.ToString(__.MessageData)))
        End If
    End Sub

    ''' <summary>
    ''' Used to set a global variable in the powerhsell engine.  This value remains instantiated until the next call to any startup script, or explicitly removed with a call to CallScript("remove-variable name").
    ''' </summary>
    ''' <param name="name">Variable name to set</param>
    Default Public Property GlobalVariable(name As String) As Object
        Get
            ' This reads and edits the InitialSessionState shared by all shells. Only shells
            ' created afterwards, on threads that have none yet, see the change. Runspaces
            ' already open keep their values.
            Dim varEntry = _iss.Variables.FirstOrDefault(Function(__) DirectCast(__, InitialSessionStateEntry).Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            If varEntry IsNot Nothing Then Return DirectCast(varEntry, SessionStateVariableEntry).Value
            Return Nothing
        End Get
        Set(value)
            ' Names are matched case-insensitively, and only the first match is removed.
            ' Exiting right after RemoveItem keeps the loop index valid.
            For i As Integer = 0 To _iss.Variables.Count - 1
                If DirectCast(_iss.Variables(i), InitialSessionStateEntry).Name.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                    _iss.Variables.RemoveItem(i)
                    Exit For
                End If
            Next
            ' Assigning Nothing deletes the entry without adding a replacement.
            If value IsNot Nothing Then
                _iss.Variables.Add(New SessionStateVariableEntry(name, value, name))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used to set a global variable in the powerhsell engine.  This value remains instantiated until the next call to any startup script, or explicitly removed with a call to CallScript("remove-variable name").
    ''' </summary>
    ''' <param name="name">Variable name to set</param>
    Public Property GlobalCredentialVariable(name As String) As NetworkCredential
        Get
            Dim varEntry = _iss.Variables.FirstOrDefault(Function(__) DirectCast(__, InitialSessionStateEntry).Name.Equals(name, StringComparison.OrdinalIgnoreCase))
            If varEntry IsNot Nothing Then
                Dim credentialValue As Object = DirectCast(varEntry, SessionStateVariableEntry).Value
                If TypeOf credentialValue Is PSCredential Then Return DirectCast(credentialValue, PSCredential).GetNetworkCredential()
                Return credentialValue
            End If
            Return Nothing
        End Get
        Set(value As NetworkCredential)
            For i As Integer = 0 To _iss.Variables.Count - 1
                If DirectCast(_iss.Variables(i), InitialSessionStateEntry).Name.Equals(name, StringComparison.OrdinalIgnoreCase) Then
                    _iss.Variables.RemoveItem(i)
                    Exit For
                End If
            Next
            If value IsNot Nothing Then
                ' The password passes over as a SecureString. Scripts see a PSCredential, and
                ' the getter turns it back into a NetworkCredential.
                Dim powershell_credential As New PSCredential(value.UserName, value.SecurePassword)
                _iss.Variables.Add(New SessionStateVariableEntry(name, powershell_credential, name))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used to set a variable in the powershell engine.  This value remains instantiated until the variable is overridden or removed, or the thread that the PowerShell object is instantiated on is terminated. 
    ''' </summary>
    ''' <param name="name">Variable name to set</param>
    Public Property Variable(name As String) As Object
        Get
            Dim result = CurrentShell.Runspace.SessionStateProxy.GetVariable(name)
            ' An empty wrapper, whether it holds nothing or a property-less PSCustomObject,
            ' reads as Nothing. A wrapper around a plain value returns that value, and a
            ' PSObject with properties is returned as is.
            If TypeOf result Is PSObject Then
                Dim pso = [PSObject].AsPSObject(result)
                If pso.Properties.Count = 0 Then
                    If pso.BaseObject Is Nothing OrElse pso.BaseObject.GetType.FullName = "System.Management.Automation.PSCustomObject" Then
                        Return Nothing
                    Else
                        Return pso.BaseObject
                    End If
                Else
                    Return result
                End If
            Else
                Return result
            End If
        End Get
        Set(value As Object)
            If value Is Nothing Then
                ' Assigning Nothing removes only names set through this class. Variables
                ' created by scripts stay in the shell.
                If _variableNames.Contains(name) Then
                    _variableNames.Remove(name)
                    CurrentShell.Runspace.SessionStateProxy.PSVariable.Remove(name)
                End If
            Else
                CurrentShell.Runspace.SessionStateProxy.SetVariable(name, value)
                ' _variableNames is one set for the whole instance, while the values live in
                ' each thread's shell. A name set on one thread is therefore listed for all of
                ' them.
                _variableNames.Add(name)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used to set a variable in the powershell engine.  This value remains instantiated until the variable is overridden or removed, or the thread that the PowerShell object is instantiated on is terminated. 
    ''' </summary>
    ''' <param name="name">Variable name to set</param>
    Public Property CredentialVariable(name As String) As NetworkCredential
        Get
            Dim result = CurrentShell.Runspace.SessionStateProxy.GetVariable(name)
            If TypeOf result Is PSCredential Then Return DirectCast(result, PSCredential).GetNetworkCredential()
            Return result
        End Get
        Set(value As NetworkCredential)
            If value Is Nothing Then
                If _variableNames.Contains(name) Then
                    _variableNames.Remove(name)
                    CurrentShell.Runspace.SessionStateProxy.PSVariable.Remove(name)
                End If
            Else
                Dim powershell_credential As New PSCredential(value.UserName, value.SecurePassword)
                CurrentShell.Runspace.SessionStateProxy.SetVariable(name, powershell_credential)
                _variableNames.Add(name)
            End If
        End Set
    End Property

    Public Property AccessToken As String

    ''' <summary>
    ''' Compared case-insensitively, the same way PowerShell treats variable names.
    ''' </summary>
    Private ReadOnly _variableNames As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Returns the names of variables that have been set on this instance only.
    ''' </summary>
    ''' <remarks>Does not return names of permanent powershell variables.</remarks>
    Public ReadOnly Property VariableNames As IEnumerable(Of String)
        Get
            ' This is the live set, not a copy, so later Variable assignments show up in it.
            Return _variableNames
        End Get
    End Property

    ''' <summary>
    ''' Returns the connected PowerShell host
    ''' </summary>
    Public ReadOnly Property Host As PSHost
        Get
            Return _host
        End Get
    End Property

    ''' <summary>
    ''' When the startup script is run, new powershell instances will have these variables imported to its global scope.
    ''' </summary>
    Protected ReadOnly Property StartupVariables As Dictionary(Of String, Object)

    Public ReadOnly Property IsDisposed As Boolean
        Get
            Return disposedValue
        End Get
    End Property

    ''' <summary>
    ''' Clears all variables on the current instance.
    ''' </summary>
    Public Sub ClearVariables()
        ClearVariablesInternal(CurrentShell)
    End Sub

    ''' <summary>
    ''' Internal worker routine for PS.ClearVariables()
    ''' </summary>
    Private Sub ClearVariablesInternal(ps As System.Management.Automation.PowerShell)
        ' Every tracked name is removed, including names never set on this thread's shell.
        ' Failures for missing names are ignored.
        For Each variableName In _variableNames
            Try
                ps.Runspace.SessionStateProxy.PSVariable.Remove(variableName)
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The disposing thread closes every thread's shell. A failure on one shell is
                ' ignored so the rest are still closed. The shared variable entries are
                ' emptied during the first pass.
                For Each ps In _shells.Values
                    Try
                        While _iss.Variables.Count
                            _iss.Variables.RemoveItem(0)
                        End While
                        ClearVariablesInternal(ps)
                        ps.Runspace.Close()
                        ps.Dispose()
                    Catch ex As Exception

                    End Try
                Next
                ' Unhooking the event stops the host from calling back into a disposed
                ' instance.
                If _writeMessageEvent IsNot Nothing Then
                    _writeMessageEvent.RemoveEventHandler(Me.Host, _writeMessageHandler)
                End If
                _shells.Dispose()
                ' After this, any call that reads _shells.Value throws, so check IsDisposed
                ' first.
                _shells = Nothing
            End If
        End If
        ' The flag is set even when disposing is False.
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
    End Sub
End Class
#End If
