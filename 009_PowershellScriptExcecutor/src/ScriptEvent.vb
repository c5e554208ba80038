Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports Microsoft.VisualBasic
Imports System.Threading
Imports System.ComponentModel.Design
Imports System.Drawing.Design


''' <summary>
''' Represents an event that can be triggered upon application logic and executed with access to the parent application's Variables through string representations of Powershell code.
''' </summary>
Public Class ScriptEvent
    Implements ICloneable
    ''' <summary>
    ''' Each event owns its own collection instance; Clone and both paste paths add copies into it
    ''' rather than sharing it, though the AppVariables setter can replace it outright.
    ''' </summary>
    Private _vars As ScriptVariableCollection = New ScriptVariableCollection
    Private _EventName As String
    ''' <summary>
    ''' Assign a name to this event.
    ''' </summary>
    Public Property EventName() As String
        Get
            Return _EventName
        End Get
        Set(ByVal value As String)
            _EventName = value
        End Set
    End Property
    Private _EventID As String
    ''' <summary>
    ''' Gets/Sets a constant string that is used internally to maintain a unique identifier for this ScriptEvent component within the parent application.
    ''' </summary>
    Public Property EventID() As String
        Get
            Return _EventID
        End Get
        Set(ByVal value As String)
            _EventID = value
        End Set
    End Property
    Private _EventScript As String
    ''' <summary>
    ''' Gets/Sets the string represetation of your powershell script to execute when this event is triggered.
    ''' </summary>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    Public Property EventScript() As String
        Get
            Return _EventScript
        End Get
        Set(ByVal value As String)
            _EventScript = value
        End Set
    End Property
    Private _EventDescription As String
    ''' <summary>
    ''' Gets/Sets a description for this event.
    ''' </summary>
    <Editor(GetType(MultilineStringEditor), GetType(UITypeEditor))> _
    Public Property EventDescription() As String
        Get
            Return _EventDescription
        End Get
        Set(ByVal value As String)
            _EventDescription = value
        End Set
    End Property
    ''' <summary>
    ''' Nullable on purpose: RunScript treats Nothing the same as False, and ToBytes writes it as
    ''' the text "Nothing" so that FromBytes can restore the unset state.
    ''' </summary>
    Private _EventEnabled As Boolean?
    ''' <summary>
    ''' Gets/Sets a value indicating whether or not this event should run upon a trigger.
    ''' </summary>
    Public Property EventEnabled() As Boolean?
        Get
            Return _EventEnabled
        End Get
        Set(ByVal value As Boolean?)
            _EventEnabled = value
        End Set
    End Property
    Private _MinimumScriptLevel As ScriptingLevels
    ''' <summary>
    ''' Gets/Sets the minimum scripting level required to run this script.
    ''' </summary>
    Public Property MinimumScriptLevel() As ScriptingLevels
        Get
            Return _MinimumScriptLevel
        End Get
        Set(ByVal value As ScriptingLevels)
            _MinimumScriptLevel = value
        End Set
    End Property

    ''' <summary>
    ''' A design-time action presented as a Boolean property. The getter always reports False, and
    ''' setting True snapshots every variable into AppDomain data under a key that only PasteVars
    ''' reads.
    ''' </summary>
    <Category("<Pseudo-Actions>"), Description("Double-Click to Copy"), EditorBrowsable(ComponentModel.EditorBrowsableState.Never), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DesignOnly(True)> _
    Property CopyVars() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                ' Each entry is an object array ordered AccessLevel, Description, Name, Value,
                ' VariableType, and PasteVars depends on these positions.
                Dim toStore As New List(Of Object())
                For Each var As ScriptVariable In AppVariables
                    Dim tostoreEntry As New ArrayList
                    tostoreEntry.Add(var.AccessLevel)
                    tostoreEntry.Add(var.Description)
                    tostoreEntry.Add(var.Name)
                    tostoreEntry.Add(var.Value)
                    tostoreEntry.Add(var.VariableType)
                    toStore.Add(tostoreEntry.ToArray)
                Next
                AppDomain.CurrentDomain.SetData("Copy.AppVars.ScriptEvent", toStore)
                MsgBox("Copied")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Counterpart of CopyVars: setting True appends the stored snapshot to this event's variables.
    ''' The snapshot stays in AppDomain data, so it can be pasted into several events.
    ''' </summary>
    <Category("<Pseudo-Actions>"), Description("Double-Click to Paste"), EditorBrowsable(ComponentModel.EditorBrowsableState.Never), DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DesignOnly(True)> _
    Property PasteVars() As Boolean
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Try
                    Dim vars = CType(AppDomain.CurrentDomain.GetData("Copy.AppVars.ScriptEvent"), List(Of Object()))
                    If vars IsNot Nothing Then
                        For Each var In vars
                            ' The indices map back from the CopyVars layout, passing Name,
                            ' Description, Value, VariableType and AccessLevel in that order.
                            AppVariables.Add(var(2), var(1), var(3), var(4), var(0))
                        Next
                    End If
                    ' Reached even when no snapshot exists, so "Pasted" also appears when nothing
                    ' was added.
                    MsgBox("Pasted")
                Catch ex As Exception
                    MsgBox("Error pasting variables: " & ex.Message)
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Specifies variables that will be made available to the script when executed.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), _
    Editor(GetType(ScriptVariable.ScriptVariableEditor), GetType(UITypeEditor))> _
    Public Property AppVariables() As ScriptVariableCollection
        Get
            Return _vars
        End Get
        Set(ByVal value As ScriptVariableCollection)
            _vars = value
        End Set
    End Property
    Private _EventTrigger As EventTriggerType
    ''' <summary>
    ''' Gets/Sets the type of application triggers that will cause this event to be executed automatically.
    ''' </summary>
    Public Property EventTrigger() As EventTriggerType
        Get
            Return _EventTrigger
        End Get
        Set(ByVal value As EventTriggerType)
            _EventTrigger = value
        End Set
    End Property

    Private _Executor As ScriptExecutor
    ''' <summary>
    ''' Gets or sets the ScriptExecutor component used by this ScriptEvent component to run its scripts.
    ''' </summary>
    Friend Property Executor() As ScriptExecutor
        Get
            Return _Executor
        End Get
        Set(ByVal value As ScriptExecutor)
            _Executor = value
        End Set
    End Property

    ''' <summary>
    ''' Runs the script through Executor. When any variable's Value is a ThreadCallRouter, the
    ''' script runs on a worker thread while this thread carries out the calls those routers marshal
    ''' back, so methods on objects owned by this thread execute here.
    ''' </summary>
    Public Sub Run()
        If Executor IsNot Nothing Then
            ' Collects one SyncEventOut handle per router, and SyncEventEnd is appended after the
            ' worker starts so WaitAny also wakes when the script finishes. With two routers, the
            ' array passed to WaitAny holds three handles.
            Dim SyncHandles As New List(Of WaitHandle)
            Dim Syncs As New List(Of ThreadCallRouter)
            For Each v As ScriptVariable In AppVariables
                If TypeOf v.Value Is ThreadCallRouter Then
                    SyncHandles.Add(DirectCast(v.Value, ThreadCallRouter).SyncEventOut)
                    Syncs.Add(v.Value)
                End If
            Next
            If Syncs.Count Then
                RunCompleted = False
                ' The worker blocks on _runStartEvent until the dispatch loop's first Set. It then
                ' runs the script, marks completion and signals SyncEventEnd, which releases the
                ' final WaitAny.
                Dim t As New Thread(New ThreadStart(Sub()
                                                        RunCompleted = False
                                                        _runStartEvent.WaitOne()
                                                        Executor.RunScript(Me)
                                                        RunCompleted = True
                                                        SyncEventEnd.Set()
                                                    End Sub))
                t.Name = "ScriptEvent.ScriptRunner"
                t.IsBackground = True
                t.Start()
                SyncHandles.Add(SyncEventEnd)
                ' Each pass waits for either a router request or the end signal. A request leaves
                ' the shared Marshaller filled by ThreadCallRouter.CallMethod, and that call is
                ' then invoked here on the calling thread.
                Do Until RunCompleted
                    _runStartEvent.Set()
                    WaitHandle.WaitAny(SyncHandles.ToArray)
                    'Waitany blocks and waits until script thread set syncevent out.  At this point, the script is requesting a marshall to the parent thread.
                    If ThreadCallRouter.Marshaller IsNot Nothing Then
                        ' The target is found by name only, among public methods. If none matches,
                        ' ReturnObject stays Nothing, but the waiting router is still released
                        ' below.
                        Dim meth As MethodInfo = ThreadCallRouter.Marshaller.MarshalledObject.GetType.GetMethod(ThreadCallRouter.Marshaller.MethodName)
                        If meth IsNot Nothing Then
                            Dim ret = meth.Invoke(ThreadCallRouter.Marshaller.MarshalledObject, ThreadCallRouter.Marshaller.MethodParams)
                            ThreadCallRouter.Marshaller.ReturnObject = ret
                        End If
                        ' Releases the router blocked in CallMethod. This signals the SyncEventIn
                        ' of MarshalledObject, so the sender passed to CallMethod has to be that
                        ' router itself.
                        CType(ThreadCallRouter.Marshaller.MarshalledObject, ThreadCallRouter).SyncEventIn.Set()
                    End If
                Loop
            Else
                'In this version of the triggered scriptrunner, there is no marshalling or threading done. Function runs directly in the callers thread.
                RunCompleted = False
                Executor.RunScript(Me)
                RunCompleted = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Auto-reset, so each Set releases one wait by the worker thread.
    ''' </summary>
    Private _runStartEvent As New AutoResetEvent(False)

    ''' <summary>
    ''' Set only on the threaded path of Run, after the worker has finished the script.
    ''' </summary>
    Public ReadOnly SyncEventEnd As New AutoResetEvent(False)
    ''' <summary>
    ''' Reset to False at the start of each Run and set True once RunScript returns. On the threaded
    ''' path it is written by the worker and polled by the dispatch loop.
    ''' </summary>
    Public RunCompleted As Boolean

    ''' <summary>
    ''' The hash follows ToString in lower case. Two events with the same trigger and names
    ''' differing only in case hash alike, and every unnamed event hashes as the empty string.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return ToString.ToLower.GetHashCode
    End Function

    ''' <summary>
    ''' Gives the trigger's enum name, a colon and space, then the event name. It returns an empty
    ''' string when there is no name, so the trigger is never shown on its own.
    ''' </summary>
    Public Overrides Function ToString() As String
        If String.IsNullOrEmpty(EventName) Then Return ""
        Return EventTrigger.ToString & ": " & EventName
    End Function

    ''' <summary>
    ''' Only forwards to TypeConverter's default conversion.
    ''' </summary>
    Private Class ScriptEventConverter
        Inherits TypeConverter
        Public Overloads Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            Return MyBase.ConvertFrom(context, culture, value)
        End Function
    End Class


    ''' <summary>
    ''' Builds the verb list on first request and caches it, so the copy and paste verbs are created
    ''' once per designer. A failure is shown in a message box and can leave a partial list.
    ''' </summary>
    Friend Class ScriptEventDesigner
        Inherits ComponentDesigner
        Private _verbs As DesignerVerbCollection
        Public Overrides ReadOnly Property Verbs() As DesignerVerbCollection
            Get
                If _verbs Is Nothing Then
                    _verbs = New DesignerVerbCollection
                    Try
                        _verbs.Add(New CopyVarsVerb(Component))
                        _verbs.Add(New PasteVarsVerb(Component))
                    Catch ex As Exception
                        MsgBox("Error adding verbs to ScriptEvent component: " & ex.ToString)
                    End Try
                End If
                Return _verbs
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Stores a reference to the live collection, not a copy, under a key separate from the one
    ''' CopyVars uses. Later edits to the source event therefore show up when pasting.
    ''' </summary>
    Friend Class CopyVarsVerb
        Inherits DesignerVerb
        Public Sub New(ByVal Component As ScriptEvent)
            MyBase.New("Copy Script Variables", Sub()
                                                   AppDomain.CurrentDomain.SetData("Copy.Variables.ScriptEvent", Component.AppVariables)
                                               End Sub)
        End Sub

    End Class

    ''' <summary>
    ''' Clones each stored variable before adding it, so the target never shares ScriptVariable
    ''' instances with the source. It does nothing if no copy was made.
    ''' </summary>
    Friend Class PasteVarsVerb
        Inherits DesignerVerb
        Public Sub New(ByVal Component As ScriptEvent)
            MyBase.New("Paste Script Variables", Sub()
                                                    Dim vars = CType(AppDomain.CurrentDomain.GetData("Copy.Variables.ScriptEvent"), ScriptVariableCollection)
                                                    If vars IsNot Nothing Then
                                                        For Each v As ScriptVariable In vars
                                                            Component.AppVariables.Add(CType(v.Clone, ScriptVariable))
                                                        Next
                                                    End If
                                                End Sub)
        End Sub

    End Class

    ''' <summary>
    ''' Produces an independent event. Variables are cloned one by one, the settings are copied, and
    ''' the Executor reference is shared; RunCompleted and the wait handles start fresh in the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim copy As New ScriptEvent
        For Each var In AppVariables
            copy.AppVariables.Add(CType(var.Clone, ScriptVariable))
        Next
        copy.EventDescription = EventDescription
        copy.EventEnabled = EventEnabled
        copy.EventName = EventName
        copy.EventScript = EventScript
        copy.EventTrigger = EventTrigger
        copy.EventID = EventID
        copy.Executor = Executor
        copy.MinimumScriptLevel = MinimumScriptLevel
        Return copy
    End Function

    ''' <summary>
    ''' Saves this ScriptEvent component to a byte array.
    ''' </summary>
    Public Function ToBytes() As Byte()
        ' Writes the record that FromBytes reads back in the same order: ID, name, description,
        ' enabled text, trigger name, level name, script, variable count, then for each variable
        ' its name, description, type name and access level as an Int32. Variable values are not
        ' stored.
        Using sw = New BinaryWriter(New MemoryStream)
            ' Nothing is written as an empty string, so it comes back as empty rather than
            ' Nothing.
            sw.Write(If(EventID, ""))
            sw.Write(If(EventName, ""))
            sw.Write(If(EventDescription, ""))
            If EventEnabled.HasValue Then
                sw.Write(EventEnabled.Value.ToString)
            Else
                sw.Write("Nothing")
            End If
            sw.Write(EventTrigger.ToString)
            sw.Write(MinimumScriptLevel.ToString)
            ' This also replaces a Nothing script on the event itself with an empty string.
            If EventScript Is Nothing Then EventScript = ""
            sw.Write(EventScript)
            sw.Write(AppVariables.Count)
            For Each avar As ScriptVariable In AppVariables
                sw.Write(If(avar.Name, ""))
                sw.Write(If(avar.Description, ""))
                If avar.VariableType Is Nothing Then
                    ' The literal "Nothing" marks an absent type name, and FromBytes treats that
                    ' text, in any letter case, as no type.
                    sw.Write("Nothing")
                Else
                    sw.Write(avar.VariableType)
                End If
                sw.Write(CInt(avar.AccessLevel))
            Next
            ' ToArray copies only the bytes written, and it is read before the Using block
            ' disposes the writer.
            Return CType(sw.BaseStream, MemoryStream).ToArray
        End Using
    End Function
    ''' <summary>
    ''' Loads this ScriptEvent component from a byte array.  This component should have <i>previously</i> been serialized using the <see cref="ToBytes()" /> function.
    ''' </summary>
    Public Shared Function FromBytes(ByVal bytes As Byte()) As ScriptEvent
        ' Reads fields in exactly the order ToBytes wrote them, so the bytes must come from
        ' ToBytes or the reads misalign or run past the end.
        Dim loaded As New ScriptEvent
        Dim sr = New BinaryReader(New MemoryStream(bytes))
        loaded.EventID = sr.ReadString()
        loaded.EventName = sr.ReadString
        loaded.EventDescription = sr.ReadString
        ' Any text other than "True" or "False", including "Nothing", leaves EventEnabled unset.
        Select Case sr.ReadString()
            Case "True"
                loaded.EventEnabled = True
            Case "False"
                loaded.EventEnabled = False
        End Select
        ' An unknown trigger name makes Enum.Parse throw, and the exception is swallowed, leaving
        ' the default trigger. The string has already been read, so later fields stay aligned.
        Try
            Dim triggerText = sr.ReadString
            If Not String.IsNullOrEmpty(triggerText) Then
                loaded.EventTrigger = [Enum].Parse(GetType(EventTriggerType), triggerText)
            End If
        Catch ex As Exception
        End Try
        Try
            Dim levelText = sr.ReadString
            If Not String.IsNullOrEmpty(levelText) Then
                loaded.MinimumScriptLevel = [Enum].Parse(GetType(ScriptingLevels), levelText)
            End If
        Catch ex As Exception
        End Try
        loaded.EventScript = sr.ReadString
        Dim varCount = sr.ReadInt32
        ' Each variable is rebuilt with a Nothing Value because values are not serialized. Its
        ' Int32 access level is converted back to the enum.
        For i = 1 To varCount
            Dim varname = sr.ReadString
            Dim avarDescription = sr.ReadString
            Dim avarTypeName = sr.ReadString
            Dim expandedVar As New ScriptVariable(varname, Nothing, avarDescription)
            If Not avarTypeName.Equals("Nothing", StringComparison.OrdinalIgnoreCase) Then
                expandedVar.VariableType = avarTypeName
            End If
            expandedVar.AccessLevel = sr.ReadInt32
            loaded.AppVariables.Add(expandedVar)
        Next
        Return loaded
    End Function

End Class

#Region "ThreadCallRouter"
''' <summary>
''' Carries one pending cross-thread call: the target object, its method name and arguments, and the
''' result that ScriptEvent.Run writes back.
''' </summary>
Public Class MethodMarshaller
    Public MarshalledObject As Object
    Public MethodName As String
    Public MethodParams() As Object
    Public ReturnObject As Object
End Class

''' <summary>
''' Provides the methods and structures necessary to marshall a method call to the designated ThreadCallRouter's thread.
''' </summary>
Public MustInherit Class ThreadCallRouter

    ''' <summary>
    ''' Records the creating thread, which CallMethod treats as the owner thread where marshalled
    ''' calls must run.
    ''' </summary>
    Sub New()
        ThreadID = Thread.CurrentThread.ManagedThreadId
    End Sub

    ''' <summary>
    ''' Shared by all routers, so only one marshalled call can be pending at a time. It is Nothing
    ''' when no call is pending, which Run checks after it wakes.
    ''' </summary>
    Public Shared Marshaller As MethodMarshaller
    ''' <summary>
    ''' SyncEventOut tells the dispatching thread that a call is waiting; SyncEventIn is signalled
    ''' back once the call has run.
    ''' </summary>
    Public SyncEventOut As New AutoResetEvent(False)
    Public SyncEventIn As New AutoResetEvent(False)
    Public ThreadID As Integer

    ''' <summary>
    ''' If method was run in parent thread, returns false.
    ''' </summary>
    Public Function CallMethod(ByVal sender As Object, ByVal methodName As String, ByVal methodParams As Object(), ByRef ReturnVal As Object) As Boolean
        If Thread.CurrentThread.ManagedThreadId <> ThreadID Then
            Marshaller = New MethodMarshaller
            Marshaller.MethodName = methodName
            Marshaller.MethodParams = methodParams
            Marshaller.MarshalledObject = sender
            SyncEventOut.Set()
            SyncEventIn.WaitOne()
            ReturnVal = Marshaller.ReturnObject
            Marshaller = Nothing
            Return True
        End If
        Return False
    End Function

End Class
#End Region

''' <summary>
''' Contains a list of ScriptEvents.
''' </summary>
Public Class ScriptEventCollection
    Inherits BindingList(Of ScriptEvent)

    ''' <summary>
    ''' Adds the items one at a time through Add, so BindingList raises a change notification for
    ''' each item.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal values As IEnumerable(Of ScriptEvent))
        For Each v In values
            Add(v)
        Next
    End Sub

End Class
