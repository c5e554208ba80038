' Mailslots for this OS: a slot is a folder under the temp dir holding one file per message; the reader holds it with a lock file naming its PID.
Imports System.IO
Imports System.Text
Imports System.Threading

Namespace MailSlots
    Public Class SlotName
        Public ReadOnly Name As String
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Shared Widening Operator CType(name As String) As SlotName
            Return New SlotName(name)
        End Operator
        Public Overrides Function ToString() As String
            Return Name
        End Function
        Friend ReadOnly Property Folder As String
            Get
                ' Characters not allowed in a file name, and backslashes, become "_", so each slot
                ' is one folder; "app\status" becomes app_status under Ellerix.MailSlots in the
                ' temp folder.
                Dim safe = String.Concat(Name.Select(Function(c) If(Path.GetInvalidFileNameChars.Contains(c) OrElse c = "\"c, "_"c, c)))
                Return Path.Combine(Path.GetTempPath, "Ellerix.MailSlots", safe)
            End Get
        End Property
        Friend ReadOnly Property LockFile As String
            Get
                Return Path.Combine(Folder, "reader.lock")
            End Get
        End Property
        ''' <summary>
        ''' True only when the lock file holds the id of a running process. A missing file,
        ''' non-numeric text or an unknown id all give False.
        ''' </summary>
        Friend Function ReaderAlive() As Boolean
            Try
                Dim pid = Integer.Parse(File.ReadAllText(LockFile).Trim)
                Return Not Process.GetProcessById(pid).HasExited
            Catch
                Return False
            End Try
        End Function
    End Class

    Public Class MailSlotReader
        Private ReadOnly _slot As SlotName
        Private _lock As FileStream
        Private _thread As Thread
        Private _stop As Boolean
        Public Property ReturnDataAsString As Boolean
        Public Event DataArrived(data As Byte())
        Public Event DataStringArrived(data As String)

        ''' <summary>
        ''' CreateNew lets only one reader hold the lock file. The stream stays open with read
        ''' sharing so writers can still read the PID.
        ''' </summary>
        Public Sub New(slot As SlotName)
            _slot = slot
            Directory.CreateDirectory(slot.Folder)
            For attempt = 1 To 2
                Try
                    _lock = New FileStream(slot.LockFile, FileMode.CreateNew, FileAccess.Write, FileShare.Read)
                    Dim pid = Encoding.ASCII.GetBytes(Process.GetCurrentProcess.Id.ToString)
                    _lock.Write(pid, 0, pid.Length) : _lock.Flush()
                    Return
                Catch ex As IOException
                    ' A lock left by a process that has gone is deleted, and creation is tried
                    ' once more. A live holder throws at once.
                    If slot.ReaderAlive Then Throw New IOException("The mailslot '" & slot.Name & "' is already held by another reader.", ex)
                    File.Delete(slot.LockFile)
                End Try
            Next
            Throw New IOException("Unable to create the mailslot '" & slot.Name & "'.")
        End Sub

        Public ReadOnly Property Started As Boolean
            Get
                Return _thread IsNot Nothing
            End Get
        End Property

        Public Sub Start()
            If _thread IsNot Nothing Then Return
            _stop = False
            _thread = New Thread(AddressOf ReadLoop) With {.IsBackground = True, .Name = "MailSlot " & _slot.Name}
            _thread.Start()
        End Sub

        Public Sub [Stop]()
            _stop = True
            ' Joining from the reader thread itself, for example inside an event handler, would
            ' never return, so that case only sets the flag.
            If _thread IsNot Nothing AndAlso _thread IsNot Thread.CurrentThread Then _thread.Join()
            _thread = Nothing
        End Sub

        ''' <summary>
        ''' Deleting the folder also discards unread messages. The lock is released first, and a
        ''' failed delete is ignored.
        ''' </summary>
        Public Sub CloseMailSlot()
            [Stop]()
            If _lock Is Nothing Then Return
            _lock.Dispose() : _lock = Nothing
            Try
                Directory.Delete(_slot.Folder, True)
            Catch
            End Try
        End Sub

        Private Sub ReadLoop()
            Do Until _stop
                Dim files = Directory.GetFiles(_slot.Folder, "*.msg")
                ' Names start with zero-padded ticks, so ordinal order is the order writers named
                ' them.
                Array.Sort(files, StringComparer.Ordinal)
                For Each f In files
                    If _stop Then Exit Do
                    ' Only .msg files are listed, so a message still being written is skipped.
                    ' Handlers run on this thread, and each file is deleted before its event, so a
                    ' message is delivered at most once.
                    Dim data = File.ReadAllBytes(f)
                    File.Delete(f)
                    If ReturnDataAsString Then RaiseEvent DataStringArrived(Encoding.UTF8.GetString(data)) Else RaiseEvent DataArrived(data)
                Next
                ' Sleeps only when the folder was empty, so a backlog drains without pauses.
                If files.Length = 0 Then Thread.Sleep(20)
            Loop
        End Sub
    End Class

    Public Class MailSlotWriter
        Private Shared _lastTicks As Long
        Private _slot As SlotName

        Public Sub New(slot As SlotName, timeout As Integer)
            _slot = slot
        End Sub

        Public Overloads Function SlotExists() As Boolean
            Return _slot IsNot Nothing AndAlso _slot.ReaderAlive
        End Function

        Public Shared Overloads Function SlotExists(name As String) As Boolean
            Return New SlotName(name).ReaderAlive
        End Function

        Public Function WriteData(data As Byte(), async As Boolean) As Boolean
            If Not SlotExists() Then Return False
            Dim ticks As Long
            SyncLock GetType(MailSlotWriter)
                ' Ticks rise strictly across all writers in this process: two writes in the same
                ' tick 1000 are named 1000 and 1001.
                ticks = Math.Max(Date.UtcNow.Ticks, _lastTicks + 1)
                _lastTicks = ticks
            End SyncLock
            Dim name = Path.Combine(_slot.Folder, String.Format("{0:D19}-{1:D8}", ticks, Process.GetCurrentProcess.Id))
            Try
                ' The message is written under a .tmp name and then renamed, so the reader never
                ' sees a partly written message.
                File.WriteAllBytes(name & ".tmp", data)
                File.Move(name & ".tmp", name & ".msg")
                Return True
            Catch ex As IOException
                Return False
            End Try
        End Function

        ''' <summary>
        ''' UTF-8 matches how the reader decodes when ReturnDataAsString is set.
        ''' </summary>
        Public Function WriteData(data As String, async As Boolean) As Boolean
            Return WriteData(Encoding.UTF8.GetBytes(data), async)
        End Function

        ''' <summary>
        ''' After this, SlotExists and WriteData return False; the reader's folder is left alone.
        ''' </summary>
        Public Sub CloseMailSlot()
            _slot = Nothing
        End Sub
    End Class
End Namespace
