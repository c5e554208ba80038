' Exposes the migration console's state to a console manager and carries out the manager's
' requests against this form. Read-only properties return the migration package, the pause flag,
' the remote-move request fields and the text currently shown in status labels. Other members
' purge a batch user's grid row and files, take a stats snapshot, write incoming move users' files
' into the working folder, list users, and handle a remote move request through a confirmation
' dialog. The remote-move fields are set only by DoNewRemoteUserMoveRequest on OK and cleared by
' DoEndRemoteUserMoveRequest. Closing either shuts down without a prompt or asks for confirmation
' when pending work remains.
Imports PowershellScriptingConfigurator
Imports System.IO
Imports Migration.Common
Imports TypelessObject.Core.TypelessConstants
Imports Migration.Helper
Imports PSProxyClient
Imports ImSOnlineProxy
Imports O365EndpointTesting
Imports LDAP

Partial Public Class FrmNewConsole
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm
#Region "MClass Delegates"

#End Region
#Region "interface members"
    ''' <summary>
    ''' Declared WithEvents so handlers elsewhere in the class can attach to its events with Handles
    ''' clauses.
    ''' </summary>
    Dim WithEvents fsw As FileSystemWatcher
    Dim WithEvents _MigProcessSlot As Ellerix.CommonClasses.MailSlots.MailSlotReader
    Dim WithEvents _O365Tests As ellerix.office365.O365tests
    ReadOnly Property MigPackage As Ellerix.TORRADORCommon.DomainObjects.MigrationPackage
        Get
            Return _MigrationPackage
        End Get
    End Property
    ReadOnly Property RemoteUserMoveInProcess As Boolean
        Get
            Return _RemoteUserMoveInProcess
        End Get
    End Property
    ReadOnly Property RemoteMoveRequestedbyUser As String
        Get
            Return _RemoteUserMoveRequestedBy
        End Get
    End Property
    ReadOnly Property RemoteMoveRequestedbyHost As String
        Get
            Return _RemoteUserMoveRequestedByHost
        End Get
    End Property
    ReadOnly Property IsPaused As Boolean
        Get
            Return _MigPaused
        End Get
    End Property
    ReadOnly Property GetBatchName As String
        Get
            Return _MigrationPackage.BatchName
        End Get
    End Property
    ReadOnly Property GetStatus As String
        Get
            Return StatCounts.Text
        End Get
    End Property
    ReadOnly Property GetLastStatus As String
        Get
            Return lblStatus.Text
        End Get
    End Property
    ReadOnly Property GetStartTimeString As String
        Get
            Return MainHeader.Values.Description
        End Get
    End Property
    ReadOnly Property GetMaxConcurrency As Integer
        Get
            ' The concurrency value is kept in the label's Tag, and -1 means it has not been set;
            ' CInt throws if the Tag holds something that cannot be converted.
            If Not (ToolStripStatusLabel1.Tag Is Nothing) Then
                Return CInt(ToolStripStatusLabel1.Tag)
            Else
                Return -1
            End If
        End Get
    End Property
    ReadOnly Property GetCPUString As String
        Get
            Return statCPU.Text
        End Get
    End Property
    ReadOnly Property GetOperatingMode As String
        Get
            ' A background run is reported as dry run and anything else as production.
            If _IsBackGround = True Then
                Return "Dry Run Mode"
            Else
                Return "Production Mode"
            End If

        End Get
    End Property
    ''' <summary>
    ''' Returns False for Nothing or any exception, but True when the key is unknown and nothing was
    ''' removed. The grid row goes first, then the dictionary entry, then the files, so a failed
    ''' delete still leaves the row removed.
    ''' </summary>
    Function DoPurgeBatchUser(ByVal User As ConsoleManager.BatchUser) As Boolean
        If User Is Nothing Then Return False
        Try
            Dim userRow As Infragistics.Win.UltraWinDataSource.UltraDataRow
            If DataRows.ContainsKey(User.FileKey) Then
                userRow = DataRows.Item(User.FileKey)
                FileDB.Rows.Remove(userRow, True)
                DataRows.Remove(User.FileKey)
                ' Every file sharing the key as its base name is matched, for example key "abc"
                ' finds abc.dat and abc.mp.
                Dim filesdel As String() = Directory.GetFiles(Workingpath, User.FileKey & ".*")
                For Each f As String In filesdel
                    File.Delete(f)
                Next
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Values are copied as the label text shows them; the count fields keep their defaults when
    ''' CountData is Nothing.
    ''' </summary>
    Function DoGetStatsData() As ConsoleManager.statsData
        Dim currentStats As New ConsoleManager.statsData
        currentStats.GBPerHr = Stats_GBPerHr.Values.Description
        currentStats.TotalMBMigrated = stats_MBMig.Values.Description
        currentStats.TotalMsgMigrated = stats_MsgMig.Values.Description
        currentStats.MemoryPCtInUse = MemCommitChr.Values.Description
        currentStats.MemoryInUse = memorypercentTotal.Values.Description
        currentStats.MsgPerSec = MessagePerSec.SetPoint
        currentStats.KbitsPerSec = kbitspersec.SetPoint
        If Not CountData Is Nothing Then
            With CountData
                currentStats.Failed = .Failed
                currentStats.Pending = .Pending
                currentStats.Processing = .Processing
                currentStats.Provisioned = .Provisioned
                currentStats.stageOneComplete = .stageOneComplete
                currentStats.MigrationCompleted = .MigrationCompleted
            End With

        End If
        currentStats.IsBackFill = _IsBackGround
        Return currentStats
    End Function
    ''' <summary>
    ''' Only failed users come back, each with LastError set, so an empty list means every file was
    ''' written; a Nothing input also yields an empty list.
    ''' </summary>
    Function DoProcessUsersForBatchMove(ByVal Users As List(Of ConsoleManager.MoveUser)) As List(Of ConsoleManager.MoveUser)
        Dim FailedUpdates As New List(Of ConsoleManager.MoveUser)
        If Users Is Nothing Then
            Return FailedUpdates
        End If
        For Each usr As ConsoleManager.MoveUser In Users
            ' Names that resolve outside the working folder are rejected before any file is
            ' written.
            If Not IsWithinWorkingPath(usr.FileNameWoExt) Then
                usr.LastError = "The file name " & usr.FileNameWoExt & " does not resolve to a location inside the working folder."
                FailedUpdates.Add(usr)
                Continue For
            End If
            ' Appends "xo" until no .dat exists, e.g. "user" becomes "userxo", then "userxoxo";
            ' only the .dat name is checked, and the changed name stays on the user object the
            ' caller passed in.
            While File.Exists(Workingpath & "\" & usr.FileNameWoExt & ".dat")
                usr.FileNameWoExt = usr.FileNameWoExt & "xo"
            End While
            Try
                ' The .dat is written before the .mp, so a failure on the second write leaves the
                ' .dat on disk while the user is reported as failed.
                File.WriteAllBytes(Workingpath & "\" & usr.FileNameWoExt & ".dat", usr.ConfigFile)
                File.WriteAllBytes(Workingpath & "\" & usr.FileNameWoExt & ".mp", usr.MigPackage)

            Catch ex As Exception
                usr.LastError = ex.ToString
                FailedUpdates.Add(usr)
            End Try
        Next
        ' One refresh runs after the whole list, even when every user failed.
        RefreshAllViews(True)


        Return FailedUpdates
    End Function
    ''' <summary>
    ''' GetFullPath resolves ".." segments, so "..\x" lands outside and gives False. The trailing
    ''' separator on the base stops a sibling such as "Work2" from matching "Work". Names that make
    ''' GetFullPath throw also give False.
    ''' </summary>
    Private Function IsWithinWorkingPath(ByVal fileNameWoExt As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(Workingpath & "\")
            Dim targetPath As String = Path.GetFullPath(Workingpath & "\" & fileNameWoExt & ".dat")
            Return targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets the three fields that DoNewRemoteUserMoveRequest sets.
    ''' </summary>
    Sub DoEndRemoteUserMoveRequest()
        _RemoteUserMoveInProcess = False
        _RemoteUserMoveRequestedBy = String.Empty
        _RemoteUserMoveRequestedByHost = String.Empty
    End Sub
    Function DoGetUserList() As List(Of ConsoleManager.BatchUser)
        Dim returnList As New List(Of ConsoleManager.BatchUser)
        ' A row that cannot be converted is skipped and logged to UnhandledExceptions.txt beside
        ' the executable, with "Ellerix" replaced by "Application" in the stack trace; a failure
        ' to write the log is ignored.
        For Each row As Infragistics.Win.UltraWinDataSource.UltraDataRow In Me.FileDB.Rows
            Try
                returnList.Add(New ConsoleManager.BatchUser(row))
            Catch ex As Exception
                Try
                    IO.File.AppendAllText(My.Application.Info.DirectoryPath & "\" & "UnhandledExceptions.txt", Now.ToString("s") & ":: " & System.Diagnostics.Process.GetCurrentProcess.ProcessName & " - " & ex.Message & vbCrLf & Replace(ex.StackTrace, "Ellerix", "Application", , , CompareMethod.Text) & vbCrLf & vbCrLf)
                Catch
                End Try
            End Try
        Next
        Return returnList
    End Function
    ''' <summary>
    ''' Any result other than OK throws, so the caller sees a cancelled request as an exception
    ''' rather than a return value.
    ''' </summary>
    Sub DoNewRemoteUserMoveRequest(ByVal Requestedby As String, ByVal HostBy As String)
        Dim moveRequestDialog As New MoveRequest
        moveRequestDialog._RequestingUser = Requestedby
        moveRequestDialog._RequestingHost = HostBy
        Select Case moveRequestDialog.ShowDialog(Me)
            Case System.Windows.Forms.DialogResult.OK
                _RemoteUserMoveInProcess = True
                _RemoteUserMoveRequestedBy = Requestedby
                _RemoteUserMoveRequestedByHost = HostBy
            Case Else
                Throw New Exception("The Move request has been canceled by the local user on " & My.Computer.Name)
        End Select
    End Sub
    ''' <summary>
    ''' The API fills a 255-character buffer and returns the number of characters it wrote, which is
    ''' used to cut off the unused padding.
    ''' </summary>
    Function GetShortName(ByVal sLongFileName As String) As String
        Dim lRetVal As Long, sShortPathName As String, iLen As Integer
        'Set up buffer area for API function call return
        sShortPathName = Space(255)
        iLen = Len(sShortPathName)
        'Call the function
        lRetVal = GetShortPathName(sLongFileName, sShortPathName, iLen)
        'Strip away unwanted characters.
        GetShortName = sShortPathName.Substring(0, CInt(lRetVal))
    End Function

#End Region
    ''' <summary>
    ''' With _NoPromptClose the form hides, runs closedown only if a package is loaded, and exits
    ''' the application without asking.
    ''' </summary>
    Private Sub FrmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If _NoPromptClose Then
            ' Mono's Application.Exit closes this form again: the second pass has nothing to do.
            If FormIsClosing Then Exit Sub
            FormIsClosing = True
            Me.Hide()
            If Not _MigrationPackage Is Nothing Then DoFormClose_Closedown()
            Application.Exit()
            Exit Sub
        End If
        ' The timer's state is saved so it can be restored if the user keeps the form open.
        Dim Wasenabled As Boolean = DispatchTimer.Enabled
        Dim Pend = GetPendingCount()
        If Pend <> 0 Then
            DispatchTimer.Enabled = False
            ' Dispatch is paused while the prompt is shown so the pending count does not change
            ' underneath it.
            Dim result As MsgBoxResult = MsgBox("Are you sure want to close the application.  You have " & CStr(GetPendingCount()) & " mailboxes that have not been migrated and closing will result in these mailboxes not being migrated. Note: Mailboxes that are currently active will complete even if the console is closed.", MsgBoxStyle.YesNo, "Confirm close")
            Select Case result
                ' Keeping the form open restores the timer; answering Yes leaves it disabled and
                ' lets the close continue.
                Case MsgBoxResult.No
                    e.Cancel = True
                    DispatchTimer.Enabled = Wasenabled
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    DispatchTimer.Enabled = Wasenabled
            End Select
        End If
        ' Closedown runs only when the close is going ahead; with no pending items there is no
        ' prompt and it always runs.
        FormIsClosing = Not e.Cancel
        If FormIsClosing Then DoFormClose_Closedown()
    End Sub

End Class
