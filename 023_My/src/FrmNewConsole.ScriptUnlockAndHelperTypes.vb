' Handles the migration console's context-menu and panel actions, works out the script access
' level for script unlocking, and holds the helper types the console uses for grid rows,
' processes, mutexes and memory checks. Restoring a removed object reads the object's .dat
' property file, renames the object's file back using a stored suffix, clears the removal marks
' and refreshes the views. Unlocking scripts looks up the access level of the source and of the
' target, either from a directory settings container or through a Graph PowerShell query, and
' grants the lower of the two. ProcessMemManager decides whether another worker process may start
' by comparing a per-instance memory estimate against total RAM and live memory counters.
Imports System.IO
Imports System.Security.Principal
Imports System.Threading
Imports ComponentFactory.Krypton.Toolkit
Imports Infragistics.Win.UltraWinDataSource
Imports Infragistics.Win.UltraWinGrid
Imports Ellerix.CommonClasses.SolutionSettingsManager
Imports Ellerix.ImSonlineProxy
Imports Ellerix.TORRADORCommon
Imports Ellerix.TORRADORCommon.DomainObjects
Imports Ellerix.TORRADORMigration.Base
Imports Ellerix.MSOL
Imports Ellerix.Proxies.Powershell
Imports PowershellScriptExcecutor

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm




    ''' <summary>
    ''' On right-click, the label's Tag is treated as a file path. If that file exists, Explorer is
    ''' opened with /Select so the file is highlighted in its folder. Any failure to start Explorer
    ''' only beeps.
    ''' </summary>
    Private Sub UserProps_UserFileName_MouseClick(sender As Object, e As MouseEventArgs) Handles UserProps_UserFileName.MouseClick
        If e.Button = MouseButtons.Right Then
            If UserProps_UserFileName.Tag IsNot Nothing AndAlso Not String.IsNullOrEmpty(CType(UserProps_UserFileName.Tag, String)) AndAlso File.Exists(UserProps_UserFileName.Tag) Then
                Try
                    Dim fname As String = CType(UserProps_UserFileName.Tag, String)
                    Dim argument As String = $"/Select, {fname}"
                    Dim info As New ProcessStartInfo("Explorer.exe", argument)
                    Process.Start(info)
                Catch ex As Exception
                    Beep()
                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores each selected grid row whose gridstate is Removed. A row's .dat file sits beside
    ''' its Tag path and has the same base name. That file must hold both RemovedFromMigration and
    ''' RemovedFromMigrationOriginalState. The object file is then renamed to its base name followed
    ''' by the stored value. For example, Tag C:\Q\abc.xyz with the value .pnd becomes C:\Q\abc.pnd.
    ''' Rows that fail are collected in Errors so the rest still run.
    ''' </summary>
    Private Sub RestoreRemovedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreRemovedToolStripMenuItem.Click
        Dim Errors As New List(Of Exception)
        ' Count is used as a Boolean here, so nothing runs when no rows are selected.
        If UltraGrid1.Selected.Rows.Count Then
            Dim prevcursor As Cursor = Cursor.Current
            ' The dispatch timer's current state is saved and the timer is paused while files are
            ' renamed. Afterwards it is put back to that saved state rather than simply switched
            ' on.
            Dim dispatchEnabled As Boolean = DispatchTimer.Enabled
            DispatchTimer.Enabled = False
            Cursor.Current = Cursors.WaitCursor
            For Each rowitem As UltraGridRow In UltraGrid1.Selected.Rows
                If CInt(rowitem.Cells("gridstate").Value) = GridState.Removed Then
                    Dim FileNameWOExt As String = Path.GetFileNameWithoutExtension(CStr(rowitem.Cells("Tag").Value))
                    Dim DatFile As String = Path.GetDirectoryName(CStr(rowitem.Cells("Tag").Value)) & "\" & Path.GetFileNameWithoutExtension(CStr(rowitem.Cells("Tag").Value)) & ".dat"
                    If Not System.IO.File.Exists(DatFile) Then
                        Errors.Add(New Exception(String.Format("The DAT file does not exist")))
                        Continue For
                    End If
                    Using Propsonfile As New Ellerix.TORRADORCommon.FileProps(DatFile, False)
                        Try
                            ' A read failure skips only this row. The Using block still disposes
                            ' the property file as Continue For leaves it.
                            Propsonfile.GetDatafromFile(False)
                        Catch ex As Exception
                            Errors.Add(New Exception("Could not restore the object due to an error: " & ex.ToString))
                            Continue For
                        End Try
                        If Propsonfile.HasProp("RemovedFromMigration") Then
                            If Propsonfile.HasProp("RemovedFromMigrationOriginalState") Then
                                Try
                                    ' The stored value is appended straight after the base name,
                                    ' so it must carry any leading dot itself. If Move throws, the
                                    ' removal properties stay on the file, so the same row can be
                                    ' retried.
                                    File.Move(CStr(rowitem.Cells("Tag").Value), Path.GetDirectoryName(CStr(rowitem.Cells("Tag").Value)) & "\" & FileNameWOExt & Propsonfile.GetProp("RemovedFromMigrationOriginalState"))
                                    Propsonfile.RemoveProp("RemovedFromMigration")
                                    Propsonfile.RemoveProp("RemovedFromMigrationOriginalState")
                                    ' The props are written only after a successful move. A write
                                    ' failure is still recorded, even though the file has already
                                    ' been renamed by then.
                                    Propsonfile.WriteDataToFIle()
                                Catch ex As Exception
                                    Errors.Add(New Exception("Could not restore the object due to an error: " & ex.ToString))
                                End Try
                            Else
                                Errors.Add(New Exception(String.Format("The object is missing the required RemovedFromMigrationOriginalState property")))
                            End If
                        Else
                            Errors.Add(New Exception(String.Format("The object does not have the required RemovedFromMigration property")))
                        End If
                    End Using
                End If

            Next
            ' Views are refreshed even when every row failed, so the grid shows what is on disk.
            RefreshAllViews(True)
            DispatchTimer.Enabled = dispatchEnabled
            Me.Cursor = prevcursor
            If Errors.Count Then
                ' When ShowDetailedIssues is off, only the failure count is shown. Otherwise each
                ' exception's full ToString text is appended, one per line.
                If HelperClass.ObtainAppSetting("ShowDetailedIssues", HelperClass.AppSettingType.Control, "Control", False, "") = False Then
                    MsgBox((Errors.Count).ToString & " removed object(s) could not be restored. Please try the operation again.", MsgBoxStyle.Exclamation, "Some objects did not be restored")
                Else
                    Dim allErrors As String = String.Empty
                    For Each myerror As Exception In Errors
                        allErrors = $"{allErrors}{myerror.ToString}{vbCrLf}"
                    Next
                    MsgBox((Errors.Count).ToString & " removed object could not be restored. Please try the operation again." & vbCrLf & allErrors, MsgBoxStyle.Exclamation, "Some objects did not be restored")
                End If
            End If
        End If
    End Sub

    Private Sub HideUserPropertiesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HideUserPropertiesToolStripMenuItem.Click
        UserProps.Visible = False
    End Sub


    Private Sub RerunExchangeDelegatesProcessorToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RerunExchangeDelegatesProcessorToolStripMenuItem.Click
        Try
            Dim result As Boolean = True
            ' Any exception raised while starting the processor is reported in a critical message
            ' box instead of propagating.
            KickoffDelegateProcessor(result)
        Catch ex As Exception
            MsgBox("Error starting the delegate processor. The error was: " & ex.ToString, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Private Sub ScriptPickerControl_Locked() Handles ScriptPickerControl.Locked

    End Sub

    ''' <summary>
    ''' Works out the script access level for both environments and returns the lower one through
    ''' ScriptingLevel. An on-premises environment reads the SAL setting from the settings
    ''' container, using the domain controller's credentials. An online environment runs a Graph
    ''' query through the proxy session. That query finds the app registration whose identifier URI
    ''' maps to Low, Medium or High. If either query throws, an error is shown and the method
    ''' returns without touching Success or ScriptingLevel.
    ''' </summary>
    Private Sub ScriptPickerControl_UnlockRequested(ByRef Success As Boolean, ByRef ScriptingLevel As ScriptingLevels) Handles ScriptPickerControl.UnlockRequested
        Dim SourceAppLevel As String = ""
        Dim TargetAppLevel As String = ""
        If Me.MigPackage.MigrationType.SourceExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Online Then

            Try
                Using SourceSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(Me.MigPackage.SourceEnvironment.DomainController.DomainControllerName, Me.MigPackage.SourceEnvironment.DomainController.LdapPort, Me.MigPackage.SourceEnvironment.DomainController.UserName, Me.MigPackage.SourceEnvironment.DomainController.Domain, Me.MigPackage.SourceEnvironment.DomainController.Password)
                    Using EllerixCOntainer = SourceSettings.EllerixContainer
                        With EllerixCOntainer
                            SourceAppLevel = .Settings.Value("SAL")
                        End With
                    End Using
                End Using
            Catch ex As Exception
                KryptonMessageBox.Show(Me, $"Error when querying for Source Environment's Script Access Level: {vbCrLf}{vbCrLf}" & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return

            End Try
        Else
            Try
                Dim MSOLLookup As Ellerix.Proxies.Powershell.[Return] = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(SourceO365MSOSessionID, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch($appLevel){ 'Ellerix/ScriptAccessLevel-Low' {'Low'} 'Ellerix/ScriptAccessLevel-Medium'{'Medium'} 'Ellerix/ScriptAccessLevel-High'{'High'} }", True)
                ' A non-OK response or a non-scalar value leaves SourceAppLevel empty, which is
                ' later treated as Low.
                If MSOLLookup.Code = Net.HttpStatusCode.OK AndAlso MSOLLookup.Value.IsCoreType Then SourceAppLevel = CType(MSOLLookup.Value.ToCoreType().Value, String)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, $"Error when querying for the Source Environment's Script Access Level: {vbCrLf}{vbCrLf}" & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        End If


        If Me.MigPackage.MigrationType.TargetExchangeVersion <> DomainObjects.MigrationType.ExchangeVersion.Online Then
            Try
                Using TargetSettings As New Ellerix.CommonClasses.SolutionSettingsManager.SolutionSettings(Me.MigPackage.TargetEnvironment.DomainController.DomainControllerName, Me.MigPackage.TargetEnvironment.DomainController.LdapPort, Me.MigPackage.TargetEnvironment.DomainController.UserName, Me.MigPackage.TargetEnvironment.DomainController.Domain, Me.MigPackage.TargetEnvironment.DomainController.Password)
                    Using EllerixCOntainer = TargetSettings.EllerixContainer
                        With EllerixCOntainer
                            TargetAppLevel = .Settings.Value("SAL")
                        End With
                    End Using
                End Using
            Catch ex As Exception
                KryptonMessageBox.Show(Me, $"Error when querying for Target Environment's Script Access Level: {vbCrLf}{vbCrLf}" & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        Else
            Try
                Dim MSOLLookup As Ellerix.Proxies.Powershell.[Return] = Ellerix365Proxy.ProxyClient.CallMSOLPowershellScript(TargetO365MSOSessionID, "$appLevel = Get-MgApplication -Search 'displayname:ellerix script access level' -ConsistencyLevel eventual|select -exp IdentifierUris; switch($appLevel){ 'Ellerix/ScriptAccessLevel-Low' {'Low'} 'Ellerix/ScriptAccessLevel-Medium'{'Medium'} 'Ellerix/ScriptAccessLevel-High'{'High'} }", True)
                ' As for the source, a non-OK response or a non-scalar value leaves the level
                ' empty.
                If MSOLLookup.Code = Net.HttpStatusCode.OK AndAlso MSOLLookup.Value.IsCoreType Then TargetAppLevel = CType(MSOLLookup.Value.ToCoreType().Value, String)
            Catch ex As Exception
                KryptonMessageBox.Show(Me, $"Error when querying for the Target Environment's Script Access Level: {vbCrLf}{vbCrLf}" & ex.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End Try
        End If

        ' A missing level on either side falls back to Low, the most restrictive level.
        If String.IsNullOrEmpty(SourceAppLevel) Then SourceAppLevel = "Low"
        If String.IsNullOrEmpty(TargetAppLevel) Then TargetAppLevel = "Low"
        Dim SourceScriptingLevel As ScriptingLevels
        Dim TargetScriptingLevel As ScriptingLevels
        Try
            ' Parsing ignores case. If the text is not a member name, the exception is swallowed
            ' and the variable keeps the enum's default value.
            SourceScriptingLevel = CType([Enum].Parse(GetType(ScriptingLevels), SourceAppLevel, True), ScriptingLevels)
        Catch ex As Exception
        End Try
        Try
            TargetScriptingLevel = CType([Enum].Parse(GetType(ScriptingLevels), TargetAppLevel, True), ScriptingLevels)
        Catch ex As Exception
        End Try


        ' The side with the smaller enum value wins. For example, source High and target Medium
        ' grants Medium, and equal levels take the target's value. Success is set to True on both
        ' branches once both lookups have finished.
        If SourceScriptingLevel < TargetScriptingLevel Then
            ScriptingLevel = SourceScriptingLevel
            Success = True
        Else
            ScriptingLevel = TargetScriptingLevel
            Success = True
        End If
    End Sub

    Private Sub menuitemShowScriptEditor_CheckedChanged(sender As Object, e As EventArgs) Handles menuitemShowScriptEditor.CheckedChanged
        ' Scripts are reloaded from EventScripts.sdf under Workingpath on every toggle, whether
        ' the menu item was checked or unchecked.
        ScriptPickerControl.Visible = menuitemShowScriptEditor.Checked
        ScriptPickerControl.LoadScripts(Workingpath & "\EventScripts.sdf")
    End Sub


    Private Sub UltraGrid1_BeforeCellUpdate(sender As Object, e As BeforeCellUpdateEventArgs) Handles UltraGrid1.BeforeCellUpdate
        Select Case e.Cell.Column.Header.Caption
            Case "Total mailbox items"
        End Select
    End Sub


    ''' <summary>
    ''' Records one endpoint probe: its address, response time, DNS CNAME and validity.
    ''' DateTimeNextCheckIfInvalid starts as Nothing, which is DateTime.MinValue, and
    ''' EndPointLastChecked is stamped at construction.
    ''' </summary>
    Private Class O365EndPoint
        Public ResponceTimeinMS As Double
        Public IpAddress As String
        Public Cname As String
        Public IsValid As Boolean
        Public DateTimeNextCheckIfInvalid As DateTime
        Public EndPointLastChecked As DateTime
        Public Sub New(Ip As String, ResponceTime As Double, DNSCname As String, Valid As Boolean)
            IpAddress = Ip
            ResponceTimeinMS = ResponceTime
            Cname = DNSCname
            IsValid = Valid
            DateTimeNextCheckIfInvalid = Nothing
            EndPointLastChecked = Date.Now
        End Sub

    End Class

    Private Delegate Sub TwoParamDelegate(Of T1, T2)(ByVal p0 As Object, ByVal p1 As Object)

    ''' <summary>
    ''' Pairs a performance counter and its instance name with the grid data row that displays it.
    ''' LastValue and SkipCount start at zero, and PendingRemoval starts False.
    ''' </summary>
    Public Class UserPerfCounterUpdates
        Public Counter As PerformanceCounter
        Public DataRow As UltraDataRow
        Public InstanceName As String
        Public LastValue As Long = 0
        Public SkipCount As Long = 0
        Public PendingRemoval As Boolean = False
        Public KeyName As Object = Nothing
        Public Tag As Object = Nothing
    End Class

    ''' <summary>
    ''' Describes a launched process by its PID and start time. _DispatchFileName keeps the given
    ''' path, and _Filename is that path with its extension changed to .dat. For example, C:\Q\a.pnd
    ''' gives C:\Q\a.dat.
    ''' </summary>
    Public Class Proc

        Public ReadOnly _PID As Integer
        Public ReadOnly _StartTime As DateTime
        Public ReadOnly _Filename As String
        Public ReadOnly _DispatchFileName As String
        Public Sub New(Pid As Integer, Startime As DateTime, Filename As String)
            _PID = Pid
            _StartTime = Startime
            _Filename = Path.ChangeExtension(Filename, "dat")
            _DispatchFileName = Filename
        End Sub
    End Class
    Private Class statsData
        Public Pending As Integer
        Public Provisioned As Integer
        Public Processing As Integer
        Public Failed As Integer
        Public MigrationCompleted As Integer
        Public stageOneComplete As Integer
        Public StatsMsg As String
    End Class
    Private Class GaugeValue
        Public Value As Long
        Public Value2 As Long
        Public Desc As String
    End Class

    Public Delegate Sub InvokeDataChangeFromMailSlotThread(Row As UltraDataRow, PctValue As Integer)


    ''' <summary>
    ''' Takes a named system mutex in the constructor and releases it in Dispose. Callers in any
    ''' process that use the same name inside a Using block are therefore serialized. The
    ''' constructor blocks with no timeout until the mutex is free.
    ''' </summary>
    Private Class MutexThis
        Implements IDisposable

        Private disposedValue As Boolean

        Private m As Mutex
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
            Dispose(True)
            ' The class has no finalizer, so SuppressFinalize has no effect here beyond the
            ' standard Dispose pattern.
            GC.SuppressFinalize(Me)
        End Sub
        Protected Overridable Sub Dispose(disposing As Boolean)


            If Not disposedValue Then
                If disposing AndAlso Me.m IsNot Nothing Then
                    Try
                        ' ReleaseMutex throws if the calling thread does not own the mutex. Such
                        ' an exception is swallowed so that Close still runs. Dispose should
                        ' therefore be called on the thread that built the object.
                        Me.m.ReleaseMutex()
                    Catch ex As Exception
                    End Try
                    Me.m.Close()
                End If
            End If
            disposedValue = True
        End Sub

        Public Sub New(ByVal Name As String)
            Me.disposedValue = False
            Try
                ' A backslash in a mutex name is read as a namespace separator, so path characters
                ' are replaced. For example, C:\Q\a.dat becomes C__Q_a.dat.
                Name = Name.Replace(":", "_").Replace("\", "_")
                Me.m = New Mutex(False, Name)
                If Me.m IsNot Nothing Then
                    ' If a previous owner exited while holding the mutex, WaitOne throws
                    ' AbandonedMutexException, but ownership has still passed to this thread.
                    ' Catching it keeps the lock held.
                    Me.m.WaitOne()
                End If
            Catch ex As AbandonedMutexException
            End Try
        End Sub

    End Class

    Private Enum Refreshmode
        ModeDefault
        ModeDispatch
        SingleItem
        SpecficListOfItems
    End Enum

    ''' <summary>
    ''' Values match the Win32 SetWindowPos hWndInsertAfter constants.
    ''' </summary>
    Private Enum HWND_ As Integer
        HWND_TOP = 0
        HWND_BOTTOM = 1
        HWND_TOPMOST = -1
        HWND_NOTOPMOST = -2
    End Enum

    ''' <summary>
    ''' Win32 SetWindowPos flags. They are meant to be combined with Or.
    ''' </summary>
    Private Enum SWP_
        SWP_DRAWFRAME = &H20
        SWP_FRAMECHANGED = &H20
        SWP_HIDEWINDOW = &H80
        SWP_NOACTIVATE = &H10
        SWP_NOCOPYBITS = &H100
        SWP_NOMOVE = &H2
        SWP_NOOWNERZORDER = &H200
        SWP_NOREDRAW = &H8
        SWP_NOREPOSITION = &H200
        SWP_NOSENDCHANGING = &H400
        SWP_NOSIZE = &H1
        SWP_NOZORDER = &H4
        SWP_SHOWWINDOW = &H40
    End Enum
    Private Delegate Sub Delagate_DoCheckForQueueMovement(ByVal FileNameWOExt As String, ByVal FullPAth As String)

    ''' <summary>
    ''' The integer values are what the grid's gridstate cell stores. RestoreRemoved, for example,
    ''' compares that cell against Removed, which is 6.
    ''' </summary>
    Public Enum GridState
        [New] = 0
        Active = 1
        Pending = 2
        Provisioned = 3
        Failed = 4
        Completed = 5
        Removed = 6
        StageOneComplete = 7
    End Enum


End Class

''' <summary>
''' Captures a row, a cell key and a value, so the write can be applied later by calling Update from
''' whichever thread owns the grid data.
''' </summary>
Public Class BGWRowUpdate
    Private _Row As UltraDataRow
    Private _Data As Object
    Private _Key As String

    Public ReadOnly Property Key As String
        Get
            Return _Key
        End Get
    End Property

    Public ReadOnly Property Row As UltraDataRow
        Get
            Return _Row
        End Get
    End Property

    Public ReadOnly Property Data As Object
        Get
            Return _Data
        End Get
    End Property

    Public Sub New(Row As UltraDataRow, Data As Object, CellKey As String)
        _Row = Row
        _Data = Data
        _Key = CellKey
    End Sub

    Public Sub Update()
        _Row.SetCellValue(_Key, _Data)
    End Sub
End Class

''' <summary>
''' Decides whether one more instance of the watched processes fits in memory. It uses a
''' per-instance estimate that starts at the configured minimum and then follows the largest peak
''' working set seen among matching processes.
''' </summary>
Public Class ProcessMemManager
    Private _percentCommit As PerformanceCounter
    Private _physMemAvail As PerformanceCounter
    Private _physMemTotal As ULong
    Private _UserMinMEMRequired As ULong
    Private _freePercentage As Single
    Private _processName As String()
    Private _pit As PerformanceCounter
    Private _MemLimit As PerformanceCounter
    Private _MemCommitted As PerformanceCounter
    Private peakLastChecked As DateTime

    Public Property OverheadPercentage As Single
        Get
            Return _freePercentage
        End Get
        Set(value As Single)
            _freePercentage = value
        End Set
    End Property

    ''' <summary>
    ''' MinMegabytesForSingleInstance is converted to bytes, so the default 50 gives 52,428,800.
    ''' FreePercentage is the fraction of memory kept in reserve, and OverheadPercentage reads and
    ''' writes this same value.
    ''' </summary>
    Public Sub New(processNames As String(), Optional MinMegabytesForSingleInstance As Long = 50, Optional FreePercentage As Single = 0.15F)
        _pit = New PerformanceCounter("Processor", "% Idle Time", "_Total")
        _MemLimit = New PerformanceCounter("Memory", "Commit Limit", True)
        _MemCommitted = New PerformanceCounter("Memory", "Committed Bytes", True)
        _percentCommit = New PerformanceCounter("Memory", "% Committed Bytes In Use", True)
        _physMemAvail = New PerformanceCounter("Memory", "Available Bytes", True)
        _physMemTotal = My.Computer.Info.TotalPhysicalMemory
        _processName = processNames
        _UserMinMEMRequired = CULng(MinMegabytesForSingleInstance * 1024 * 1024)
        _freePercentage = FreePercentage
    End Sub

    Public Function AvailableToStart() As Boolean
        Try
            Dim instanceCount As Integer = 0
            Dim peakWorkingSet As Long = 0
            ' Names are compared with VB Like, with both sides lower-cased, so patterns such as
            ' worker* match case-insensitively. A process that throws, for example one that has
            ' exited or denies access, is skipped for that pattern only.
            For Each runningProcess As Process In Process.GetProcesses()
                For Each processPattern As String In _processName
                    Try
                        If runningProcess.ProcessName.ToLower() Like processPattern.ToLower() Then
                            If runningProcess.PeakWorkingSet64 > peakWorkingSet Then
                                peakWorkingSet = runningProcess.PeakWorkingSet64
                            End If
                            instanceCount += 1
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Next
            ' A larger peak raises the estimate at once. A smaller peak lowers it only once more
            ' than five minutes have passed since peakLastChecked was last set, so brief dips do
            ' not shrink the estimate.
            If peakWorkingSet > 0 AndAlso peakWorkingSet > _UserMinMEMRequired Then
                _UserMinMEMRequired = CULng(peakWorkingSet)
            ElseIf peakWorkingSet > 0 Then
                If peakLastChecked = DateTime.MinValue Then
                    peakLastChecked = DateTime.Now
                End If
                If Now.Subtract(peakLastChecked).TotalMinutes > 5 Then
                    peakLastChecked = DateTime.Now
                    _UserMinMEMRequired = CULng(peakWorkingSet)
                End If
            End If
            ' Worked example: with 16 GiB of RAM and a reserve of 0.15, the budget is 13.6 GiB.
            ' Four running instances at an 800 MB estimate need (4+1)×800 MB, which is 4 GB, so
            ' this check passes.
            If CSng((instanceCount + 1) * _UserMinMEMRequired) > _physMemTotal * (1 - _freePercentage) Then
                Return False
            End If
            ' Mono has no Memory counters (they read 0); the total-RAM check above is all it gets.
            If Not PerformanceCounterCategory.Exists("Memory") Then Return True
            ' Each live check needs twice the estimate free. With an 800 MB estimate, at least 1.6
            ' GB of available RAM and 1.6 GB of commit headroom are required.
            If _physMemAvail.NextValue() < CSng(_UserMinMEMRequired * 2) Then
                Return False
            End If
            If _MemLimit.NextValue() - _MemCommitted.NextValue() < CSng(_UserMinMEMRequired * 2) Then
                Return False
            End If
            ' Committed bytes must stay below (1 - reserve) × 100 percent, which is 85% with the
            ' default reserve.
            If _percentCommit.NextValue() >= (1 - _freePercentage) * 100 Then
                Return False
            End If
            If _physMemAvail.NextValue() / _physMemTotal < _freePercentage Then
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Any failure, such as an unreadable counter, is answered with False so that no new
            ' process is started.
            Return False
        End Try
    End Function
End Class
