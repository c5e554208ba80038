Imports System.Collections.Concurrent
Imports System.Threading

''' <summary>
''' Provides a thread pool for executing PowerShell commands.
''' </summary>
Public Class PSThreadPool
    Implements IDisposable

    ''' <summary>
    ''' Creates a new thread pool of the specified size for executing concurrent PowerShell commands.
    ''' </summary>
    ''' <param name="threadCount">Specifies the number of threads in the thread pool, or the desired level of concurrently executable commands.</param>
    ''' <param name="CreateShellCallback">A Func(Of Powershell.PSBridge) delegate that creates new PSBridge objects on request.</param>
    Public Sub New(threadCount As Integer, CreateShellCallback As Func(Of PSBridge))
        ' A threadCount of zero or less creates no workers, and queued work is then never run.
        For i As Integer = 1 To threadCount
            ' Each worker calls CreateShellCallback on its own thread to get its own PSBridge. The
            ' callback must tolerate being called from threadCount threads at once.
            Dim t As New Thread(Sub()
                                    Me.threadWorker(CreateShellCallback)
                                End Sub)
            With t
                .Name = $"PSBridge.PSThreadPool.threadWorker.{i}"
                ' Background workers do not keep the process alive if the pool is never shut down.
                .IsBackground = True
                .SetApartmentState(ApartmentState.MTA)
            End With
            SyncLock _threadsLocker
                _threads.Add(t)
            End SyncLock
            t.Start()
        Next
    End Sub

    ''' <summary>
    ''' Args set to Nothing means the delegate takes only the PSBridge. The ParamArray overload
    ''' always supplies an array, which may be empty.
    ''' </summary>
    Private _workQueue As New ConcurrentQueue(Of ([Delegate], Object()))
    Private _threads As New List(Of Thread)
    Private ReadOnly _threadsLocker As New Object
    Private _exiting As Boolean

    ''' <summary>
    ''' Dequeues and executes commands submitted to the thread pool.
    ''' </summary>
    ''' <param name="shellCreate">The Func(Of PSBridge) delegate for creating PowerShell runspaces.</param>
    ''' <remarks>This method is run in the context of the thread in the pool.</remarks>
    Private Sub threadWorker(shellCreate As Func(Of PSBridge))

        Try

            Dim pshell As PSBridge = shellCreate.Invoke

            ' If the callback returns Nothing, this worker ends without running work and without
            ' raising ThreadException.
            If pshell IsNot Nothing Then
                Using pshell

                    Do Until Me._exiting

                        Dim data As (workDelegate As [Delegate], Args As Object())

                        If Me._workQueue.TryDequeue(data) Then

                            Try
                                If data.Args Is Nothing Then
                                    data.workDelegate.DynamicInvoke(pshell)
                                Else
                                    ' The bridge goes first, then the queued args. QueueWork(1,
                                    ' "a", work) is invoked as work(pshell, 1, "a").
                                    data.workDelegate.DynamicInvoke(New Object() {pshell}.Concat(data.Args).ToArray())
                                    data.Args = Nothing
                                End If

                            Finally
                                ' This Finally also runs when the work throws. The exception then
                                ' leaves the Using, which disposes this worker's shell, and
                                ' reaches the Catch below. That worker thread ends for good and
                                ' ThreadCount drops by one.
                                If Me._workQueue.Count < Me.MaxQueueSizeBeforeBlocking Then
                                    ' A free slot is reported only after a job finishes, not when
                                    ' it is dequeued. With a limit of 3 and 3 queued, a blocked
                                    ' QueueWork resumes once a worker finishes an item and Count
                                    ' is 2. With a limit of 0, Count < 0 is never true, but
                                    ' QueueWork never waits then.
                                    Me._blocker.Set()
                                End If
                                If Me._workQueue.IsEmpty Then
                                    Me._idleEvent.Set()
                                End If
                            End Try

                        Else

                            SyncLock Me._workLocker
                                ' Monitor.Wait returns on its 5 s timeout or when pulsed. The loop
                                ' keeps an idle worker asleep, checking _exiting and the queue
                                ' under the lock before each wait, until work is queued or
                                ' ShutdownPool sets _exiting.
                                Do Until Me._exiting OrElse Not Me._workQueue.IsEmpty
                                    Monitor.Wait(Me._workLocker, 5000)
                                Loop
                            End SyncLock

                        End If
                    Loop
                End Using


            End If

        Catch ex As Exception
            ' Handlers run on the failing worker thread, just before it removes itself from the
            ' pool.
            RaiseEvent ThreadException(Thread.CurrentThread.Name, ex)
        End Try

        ' ShutdownPool and ThreadCount rely on this removal to see that the worker has stopped.
        SyncLock Me._threadsLocker
            Me._threads.Remove(Thread.CurrentThread)
        End SyncLock

    End Sub

    Private ReadOnly _workLocker As New Object

    ''' <summary>
    ''' This starts signaled, so QueueWork does not wait until the queue first reaches the limit.
    ''' </summary>
    Private ReadOnly _blocker As New ManualResetEventSlim(True, 100)
    ''' <summary>
    ''' This starts signaled, so WaitForQueueIdle returns at once on a pool that has never been
    ''' given work.
    ''' </summary>
    Private ReadOnly _idleEvent As New ManualResetEventSlim(True, 100)

    ''' <summary>
    ''' Waits for the work queue to be idle by blocking the calling thread.
    ''' </summary>
    ''' <param name="TimeoutMS">A value in milliseconds to stop waiting for an idle queue. Leave as 0 for unlimited timeout.</param>
    ''' <remarks>If there are still calls in progress when the queue becomes empty, and the calling thread is within the threadpool, then this method will wait for them to return as well.</remarks>
    Public Sub WaitForQueueIdle(Optional TimeoutMS As Integer = 0)
WaitAgain:
        ' TimeoutMS applies to each wait, so the total time can exceed it when the queue refills.
        ' A timeout returns without any signal to the caller.
        If TimeoutMS <> 0 Then
            If Not Me._idleEvent.Wait(TimeoutMS) Then
                Return
            End If
        Else
            Me._idleEvent.Wait()
        End If
        ' Joining the current thread cannot complete, so this is a 250 ms pause. It lets calls
        ' still running on other workers finish. The queue is then checked again because new work
        ' may have arrived.
        Thread.CurrentThread.Join(250)
        If Not Me._workQueue.IsEmpty Then GoTo WaitAgain
    End Sub

    Private _maxQueueSizeBeforeBlocking As UInteger

    ''' <summary>
    ''' Sets or gets the maximum queue size before subsequent calls to <see cref="PSThreadPool.QueueWork">QueueWork</see> methods hang until entries are encessed and the queue drops below the maximum.
    ''' </summary>
    Public Property MaxQueueSizeBeforeBlocking As UInteger
        Get
            Return Me._maxQueueSizeBeforeBlocking
        End Get
        Set(value As UInteger)
            ' Setting 0 turns off blocking and opens the gate. QueueWork skips the wait when the
            ' limit is 0. A nonzero limit above the current Count opens the gate for waiting
            ' callers.
            Me._maxQueueSizeBeforeBlocking = value
            If Me.MaxQueueSizeBeforeBlocking = 0 OrElse
                Me._workQueue.Count < Me.MaxQueueSizeBeforeBlocking Then
                Me._blocker.Set()
            Else
                Me._blocker.Reset()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the thread pool to no longer take any new commands and returns after all queued commands have been completed.
    ''' </summary>
    Public Sub ShutdownPool()

        Me._exiting = True
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
        ' Work that no worker has taken yet is discarded, not run. A job already in progress
        ' finishes before its worker sees _exiting.
        Do Until Me._workQueue.Count = 0
            Dim discardedWork As ([Delegate], Object())
            Me._workQueue.TryDequeue(discardedWork)
        Loop

        ' Each worker removes itself from _threads on the way out, whether it ended normally or by
        ' failure. This polls every 200 ms until all are gone.
        Do Until Me._threads.Count = 0
            Thread.Sleep(200)
        Loop

    End Sub

    ''' <summary>
    ''' Receives updates with the ThreadName and an Exception if a thread fails due to an unhandled exception.
    ''' </summary>
    Public Event ThreadException(threadName As String, ex As Exception)

    Public ReadOnly Property ThreadCount As Integer
        Get
            Return Me._threads.Count
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Me._workQueue.Count
        End Get
    End Property

    ''' <summary>
    ''' If there is no queued work, sends an event to release any blocked calls to QueueWork.
    ''' </summary>
    ''' <returns>Returns true if a blocker was released, and false if the calling thread should wait, as there are legtimate blocked calls from other threads waiting.</returns>
    Public Function ReleaseAnyBlocking() As Boolean
        ' False means work is queued or a worker is judged busy. Only when neither holds are both
        ' events forced open.
        If Not Me._workQueue.IsEmpty Then Return False
        SyncLock Me._threadsLocker
            If Me._threads.Any(Function(__) (__.ThreadState And Not ThreadState.Background) = ThreadState.Running) Then
                Return False
            End If
        End SyncLock
        Me._blocker.Set()
        Me._idleEvent.Set()
        Return True
    End Function

    Public Sub QueueWork(work As Action(Of PSBridge))
        ' Idle is cleared before the item is enqueued, so a WaitForQueueIdle caller cannot see the
        ' event set while this item is already in the queue.
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, Nothing))
        ' This closes the gate once this enqueue fills the queue to the limit, so the next caller
        ' waits in _blocker.Wait until a worker finishes an item.
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        ' Monitor.PulseAll must be called while holding _workLocker. It wakes every idle worker,
        ' and those that find the queue empty go back to waiting.
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    Public Sub QueueWork(Of Param1)(p1 As Param1, work As Action(Of PSBridge, Param1))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    Public Sub QueueWork(Of Param1, Param2)(p1 As Param1, p2 As Param2, work As Action(Of PSBridge, Param1, Param2))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1, p2}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    Public Sub QueueWork(Of Param1, Param2, Param3)(p1 As Param1, p2 As Param2, p3 As Param3, work As Action(Of PSBridge, Param1, Param2, Param3))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1, p2, p3}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub


    Public Sub QueueWork(Of Param1, Param2, Param3, Param4)(p1 As Param1, p2 As Param2, p3 As Param3, p4 As Param4, work As Action(Of PSBridge, Param1, Param2, Param3, Param4))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1, p2, p3, p4}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    Public Sub QueueWork(Of Param1, Param2, Param3, Param4, Param5)(p1 As Param1,
                                                                    p2 As Param2,
                                                                    p3 As Param3,
                                                                    p4 As Param4,
                                                                    p5 As Param5,
                                                                    work As Action(Of PSBridge,
                                                                                      Param1,
                                                                                      Param2,
                                                                                      Param3,
                                                                                      Param4,
                                                                                      Param5))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1, p2, p3, p4, p5}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    Public Sub QueueWork(Of Param1, Param2, Param3, Param4, Param5, Param6)(p1 As Param1,
                                                                            p2 As Param2,
                                                                            p3 As Param3,
                                                                            p4 As Param4,
                                                                            p5 As Param5,
                                                                            p6 As Param6,
                                                                            work As Action(Of PSBridge,
                                                                                              Param1,
                                                                                              Param2,
                                                                                              Param3,
                                                                                              Param4,
                                                                                              Param5,
                                                                                              Param6))
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((work, {p1, p2, p3, p4, p5, p6}))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Queues a delegate as Work along with a variable number of arguments. These may not line up exactly with the Action(Of) or Func(Of)
    ''' signatures found in other overloads.
    ''' </summary>
    ''' <param name="Work">The delegate to be used as Work. Make sure that the number of parameters line up exactly with the number of values given in the VarArgs array!</param>
    ''' <param name="Args">The args to be passed to the delegate.</param>
    Public Sub QueueWork(ByVal Work As [Delegate], ByVal ParamArray [Args]() As Object)
        ' A delegate taking (PSBridge, String, Integer) needs exactly two Args.
        If (Args.Length + 1) <> Work.Method.GetParameters.Length Then
            Throw New ArgumentOutOfRangeException(
                "The count of Args does not match the number of method parameters for the delegated method (minus the inherent PSBridge).")
        ElseIf Work.Method.GetParameters.First.ParameterType IsNot GetType(PSBridge) Then
            Throw New ArgumentException("The first parameter of the work delegate must be of type PSBridge")
        End If
        Me._idleEvent.Reset()
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Wait()
        End If
        Me._workQueue.Enqueue((Work, [Args]))
        If Me.MaxQueueSizeBeforeBlocking <> 0 AndAlso
            Me._workQueue.Count >= Me.MaxQueueSizeBeforeBlocking Then
            Me._blocker.Reset()
        End If
        SyncLock Me._workLocker
            Monitor.PulseAll(Me._workLocker)
        End SyncLock
    End Sub




#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Shutting down here discards any queued work not yet taken. A second Dispose does
                ' nothing.
                Me.ShutdownPool()
            End If
            Me.disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
