' Hands out one open SQLite connection per thread and per database, keyed by the data source or,
' when that is empty, by the full URI. Instance keeps one manager per key. GetConnection lazily
' opens the calling thread's connection, binds the custom scalar functions, sets temp_store to
' memory and clones the templates in CommonCommands onto it. Each opened connection is also
' recorded in a shared per-key list, so Shutdown can close connections opened on every thread.
' Templates should be in CommonCommands before a thread reads its clones through the default
' property, because clones are made only inside GetConnection.
Imports System.Collections.Concurrent
Imports System.Data.SQLite
Imports System.Reflection

Friend Class ConnectionManager
  Implements IDisposable
  ''' <summary>
  ''' Shared by all managers: every connection opened for a key on any thread. GetConnection and
  ''' Shutdown lock each list on itself while changing it.
  ''' </summary>
  Private Shared _connections As New Dictionary(Of String, List(Of SQLiteConnection))(StringComparer.OrdinalIgnoreCase)

  ''' <summary>
  ''' One manager per key. Keys compare case-insensitively, so paths that differ only in case share
  ''' a manager.
  ''' </summary>
  Private Shared _instances As New Dictionary(Of String, ConnectionManager)(StringComparer.OrdinalIgnoreCase)
  ''' <summary>
  ''' Per-thread clones of CommonCommands, keyed by managed thread id and bound to that thread's
  ''' connection.
  ''' </summary>
  Private _commands As ConcurrentDictionary(Of Integer, Dictionary(Of String, SQLiteCommand)) = New ConcurrentDictionary(Of Integer, Dictionary(Of String, SQLiteCommand))
  Private _connBuilder As SQLiteConnectionStringBuilder
  ''' <summary>
  ''' Each thread sees its own map of key to connection. The initializer runs only for the first
  ''' thread, so other threads see Nothing until GetConnection creates the map.
  ''' </summary>
  <ThreadStatic>
  Private Shared _dbcn As Dictionary(Of String, SQLiteConnection) = New Dictionary(Of String, SQLiteConnection)(StringComparer.OrdinalIgnoreCase)
  Private Shared _deterministic As New SqliteDeterministicFunction
  ''' <summary>
  ''' Registers the custom function names and enables the shared function object once, before the
  ''' class is first used.
  ''' </summary>
  Shared Sub New()
    _deterministic.FunctionNames.Add("GetValue")
    _deterministic.FunctionNames.Add("RegexGet")
    _deterministic.FunctionNames.Add("REGEX")
    _deterministic.FunctionNames.Add("GetDotNetUTC")
    _deterministic.Enabled = True
  End Sub
  ''' <summary>
  ''' Private, so callers go through Instance, which caches managers. Makes sure the shared
  ''' connection list for this key exists before any connection is added to it.
  ''' </summary>
  Private Sub New(connectionBuilder As SQLiteConnectionStringBuilder)
    _connBuilder = connectionBuilder

    Dim dataSource = _connBuilder.DataSource
    If String.IsNullOrEmpty(dataSource) Then
      dataSource = _connBuilder.FullUri
    End If
    If Not _connections.ContainsKey(dataSource) Then
      _connections(dataSource) = New List(Of SQLiteConnection)
    End If

    _CommonCommands = New Dictionary(Of String, SQLiteCommand)(StringComparer.OrdinalIgnoreCase)
  End Sub

  ''' <summary>
  ''' Returns the cached manager for the builder's key and creates it on first request. If the
  ''' cached manager was built with a different password, it is disposed, which closes its
  ''' connections, and then replaced. A second request for the same file with a new password
  ''' therefore gets fresh connections.
  ''' </summary>
  Public Shared ReadOnly Property Instance(connectionBuilder As SQLiteConnectionStringBuilder) As ConnectionManager
    Get
      Dim dataSource = connectionBuilder.DataSource
      If String.IsNullOrEmpty(dataSource) Then
        dataSource = connectionBuilder.FullUri
      End If

      SyncLock _instances
        If Not _instances.ContainsKey(dataSource) Then
          Dim newItem = New ConnectionManager(connectionBuilder)
          _instances(dataSource) = newItem
        Else
          If _instances(dataSource)._connBuilder.Password <> connectionBuilder.Password Then
            _instances(dataSource).Dispose()
            _instances(dataSource) = New ConnectionManager(connectionBuilder)
          End If
        End If
        Return _instances(dataSource)
      End SyncLock
    End Get
  End Property
  ''' <summary>
  ''' Returns the calling thread's connection for this key, opening a new one when needed. Later
  ''' calls on the same thread reuse it.
  ''' </summary>
  Public Function GetConnection() As SQLiteConnection
    If _dbcn Is Nothing Then
      _dbcn = New Dictionary(Of String, SQLiteConnection)(StringComparer.OrdinalIgnoreCase)
    End If
    Dim dataSource = _connBuilder.DataSource
    If String.IsNullOrEmpty(dataSource) Then
      dataSource = _connBuilder.FullUri
    End If
    ' A new connection is opened when the thread has none for the key, when reflection shows the
    ' cached one is disposed, or when it is Closed. The missing-key case makes the Not true, so
    ' OrElse skips the index that would fail.
    If Not (_dbcn.ContainsKey(dataSource) AndAlso Not GetDisposedState(_dbcn(dataSource))) OrElse _dbcn(dataSource).State = ConnectionState.Closed Then
      _dbcn(dataSource) = New SQLiteConnection(_connBuilder.ConnectionString)
      _dbcn(dataSource).Open()

      Dim myComparer As RegexComparer
      myComparer = New RegexComparer
      ' Functions are bound per connection, so every newly opened connection has to bind them
      ' again.
      _dbcn(dataSource).BindFunction(New SQLiteFunctionAttribute("REGEX", 2, FunctionType.Scalar, SQLiteFunctionFlags.Deterministic), myComparer)


      Dim cn As DataObjectGetValue = New DataObjectGetValue
      _dbcn(dataSource).BindFunction(New SQLiteFunctionAttribute("GetValue", 2, FunctionType.Scalar, SQLiteFunctionFlags.Deterministic), cn)
      Dim db As RegexGet = New RegexGet
      _dbcn(dataSource).BindFunction(New SQLiteFunctionAttribute("RegexGet", 2, FunctionType.Scalar, SQLiteFunctionFlags.Deterministic), db)
      Dim dotNet As DotNetUTC = New DotNetUTC
      _dbcn(dataSource).BindFunction(New SQLiteFunctionAttribute("DotNetUTC", 0, FunctionType.Scalar, SQLiteFunctionFlags.Deterministic), dotNet)

      Try
        Using cmd As SQLiteCommand = _dbcn(dataSource).CreateCommand
          ' Often programmers create a SQLite database with bulk operations.  These are very slow when the database
          ' file is actually on disk.  Therefore the user often sets temp_store = file.  However, once data is written to
          ' disk database performance is much diminished, regardless of journal mode.  The default cache size for SQLite
          ' is only 2000 pages.  If the database writes beyond this threshold, data is written to disk thus incurring a performance
          ' penalty beyond the initial penalty from setting temp_store = file.  Setting temp_store = memory will allow the application
          ' to perform large database operations without ever writing to disk, increased performance is usually seen.  Just
          ' remember to set the cache size accordingly.
          cmd.CommandText = "PRAGMA temp_store = memory;"
          cmd.ExecuteNonQuery()
        End Using
      Catch ex As Exception

      End Try

      ' Recorded in the shared list so that Shutdown, called on any thread, can close it.
      SyncLock _connections(dataSource)
        _connections(dataSource).Add(_dbcn(dataSource))
      End SyncLock
      ' Replaces this thread's clone set, because older clones point at the previous connection.
      _commands(Threading.Thread.CurrentThread.ManagedThreadId) = New Dictionary(Of String, SQLiteCommand)(StringComparer.OrdinalIgnoreCase)

      If CommonCommands.Count Then
        For Each it In CommonCommands
          Dim newc = DirectCast(it.Value.Clone, SQLiteCommand)
          newc.Connection = _dbcn.Item(dataSource)
          ' Clones must not carry a transaction over from the template.
          newc.Transaction = Nothing
          _commands(Threading.Thread.CurrentThread.ManagedThreadId)(it.Key) = newc

        Next
      End If

    Else
      ' On a reused connection, a count that differs from CommonCommands means templates were
      ' added after the clones were made. Only the missing keys are cloned.
      If Not _commands.ContainsKey(Threading.Thread.CurrentThread.ManagedThreadId) OrElse CommonCommands.Count <> _commands(Threading.Thread.CurrentThread.ManagedThreadId).Count Then
        For Each it In CommonCommands
          If _commands(Threading.Thread.CurrentThread.ManagedThreadId).ContainsKey(it.Key) Then
            Continue For
          End If
          Dim newc = DirectCast(it.Value.Clone, SQLiteCommand)
          newc.Connection = _dbcn.Item(dataSource)
          newc.Transaction = Nothing
          _commands(Threading.Thread.CurrentThread.ManagedThreadId)(it.Key) = newc
        Next
      End If
    End If
    ' Set on every call, including when the connection is reused.
    _dbcn.Item(dataSource).DefaultTimeout = 30000
    Return _dbcn.Item(dataSource)
  End Function


  ''' <summary>
  ''' Uses reflection to read an instance field of any visibility named "disposed" in any case.
  ''' Returns False when the type has no such field, so such objects count as not disposed.
  ''' </summary>
  Private Shared Function GetDisposedState(obj As Object) As Boolean
    Dim t As Type = obj.GetType()
    Dim fields = t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
    Dim disposedFields = fields.Where(Function(f) f.Name.Equals("disposed", StringComparison.OrdinalIgnoreCase))

    If disposedFields.Any Then
      Return CBool(disposedFields.First().GetValue(obj))
    End If
    Return False
  End Function


  ''' <summary>
  ''' Looks up clones by the current thread's id. A thread without clones gets a new empty
  ''' dictionary, and that dictionary is not stored.
  ''' </summary>
  Default Public ReadOnly Property ConnectionSpecificCommands(cn As SQLiteConnection) As Dictionary(Of String, SQLiteCommand)
    Get
      If _commands.ContainsKey(Threading.Thread.CurrentThread.ManagedThreadId) Then
        Return _commands.item(Threading.Thread.CurrentThread.ManagedThreadId)
      Else
        Return New Dictionary(Of String, SQLiteCommand)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Template commands shared by all threads. GetConnection clones them for each thread.
  ''' </summary>
  Public ReadOnly Property CommonCommands As Dictionary(Of String, SQLiteCommand)

  ''' <summary>
  ''' Unbinds functions, then closes and disposes every connection recorded for this key from all
  ''' threads. The manager stays cached, and a thread's closed connection is reopened by its next
  ''' GetConnection call.
  ''' </summary>
  Public Sub Shutdown()
    Dim dataSource = _connBuilder.DataSource
    If String.IsNullOrEmpty(dataSource) Then
      dataSource = _connBuilder.FullUri
    End If


    SyncLock _connections(dataSource)
      ' ToArray copies the list, so items can be removed inside the loop.
      For Each dbcn In _connections(dataSource).ToArray
        If dbcn Is Nothing Then
          Continue For
        Else
          dbcn.UnbindAllFunctions(False)
          dbcn.Close()
          dbcn.Dispose()
          _connections(dataSource).Remove(dbcn)
        End If
      Next

    End SyncLock
    ' Forces a collection and waits for pending finalizers before returning.
    GC.Collect()
    GC.WaitForPendingFinalizers()


  End Sub

#Region "IDisposable Support"

  Private disposedValue As Boolean ' To detect redundant calls

  ' IDisposable
  Protected Overridable Sub Dispose(disposing As Boolean)
    If Not Me.disposedValue Then
      If disposing Then
        Dim dataSource = _connBuilder.DataSource
        If String.IsNullOrEmpty(dataSource) Then
          dataSource = _connBuilder.FullUri
        End If

        ' Disposes and removes only the current thread's clones. Clones held by other threads are
        ' left alone here.
        For Each cn In _connections(dataSource).ToArray
          If _commands.ContainsKey(Threading.Thread.CurrentThread.ManagedThreadId) Then
            For Each cmd In _commands(Threading.Thread.CurrentThread.ManagedThreadId).ToArray
              cmd.Value.Dispose()
              _commands(Threading.Thread.CurrentThread.ManagedThreadId).Remove(cmd.Key)
            Next
          End If
        Next
        ' Removed before Shutdown, so the next call to Instance builds a fresh manager.
        SyncLock _instances
          _instances.Remove(dataSource)
        End SyncLock
        Shutdown()
      End If

    End If
    ' Set even when disposing is False, so later calls do nothing.
    disposedValue = True
  End Sub
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
  End Sub
#End Region

End Class
