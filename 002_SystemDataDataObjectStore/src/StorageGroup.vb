' One SQLite database holding the DataStore tables and a settings table, with one connection per thread.
Imports System.Data.SQLite

Public Class StorageGroup
    Implements IDisposable

    ''' <summary>
    ''' Connection settings, and also the key by which CN and Dispose find this database's
    ''' ConnectionManager.
    ''' </summary>
    Private ReadOnly _builder As SQLiteConnectionStringBuilder
    Private _settings As SettingsStore

    Public Property BulkInsertBatchSize As UInteger = 1000

    Private Sub New(builder As SQLiteConnectionStringBuilder)
        _builder = builder
    End Sub

    ''' <summary>
    ''' Only builds connection settings for folder plus fileName; no file is opened here. An
    ''' existing file with OpenIfExists = False throws DuplicateNameException. An empty password
    ''' leaves the Password setting unset.
    ''' </summary>
    Public Shared Function NewFileBasedStore(fileName As String, folder As String, Optional password As String = "", Optional OpenIfExists As Boolean = True) As StorageGroup
        Dim path = IO.Path.Combine(folder, fileName)
        If IO.File.Exists(path) And Not OpenIfExists Then Throw New DuplicateNameException($"A store file already exists at '{path}' and the OpenIfExists option is False.")
        Dim b As New SQLiteConnectionStringBuilder With {.DataSource = path}
        If Not String.IsNullOrEmpty(password) Then b.Password = password
        Return New StorageGroup(b)
    End Function

    Public ReadOnly Property CN As SQLiteConnection
        Get
            ' Each read asks the ConnectionManager kept for this builder for a connection, so the
            ' connection is fetched again on every use.
            Return ConnectionManager.Instance(_builder).GetConnection()
        End Get
    End Property

    ''' <summary>
    ''' Only tables in sqlite_master are checked, so memory copies in the temp schema are never
    ''' found. The name must match exactly.
    ''' </summary>
    Public Function StoreExists(name As String) As Boolean
        Using cm = CN.CreateCommand
            cm.Parameters.Add(New SQLiteParameter("@name", name))
            cm.CommandText = "SELECT count(*) FROM sqlite_master WHERE type = 'table' AND name = @name"
            Return CLng(cm.ExecuteScalar()) > 0
        End Using
    End Function

    Public Function CreateStore(Of T)(Optional OpenIfExists As Boolean = True) As DataStore(Of T)
        ' The store name defaults to the type's FullName, e.g. MyApp.Person.
        Return CreateStore(Of T)(GetType(T).FullName, OpenIfExists)
    End Function

    Public Function CreateStore(Of T)(name As String, Optional OpenIfExists As Boolean = True) As DataStore(Of T)
        If StoreExists(name) And Not OpenIfExists Then Throw New DuplicateNameException($"A data store already exists with the name '{name}' and the OpenIfExists option is False.")
        Return New DataStore(Of T)(Me, name)
    End Function

    Private ReadOnly Property Settings As SettingsStore
        Get
            ' The settings table StorageGroupSettings is opened on first use and kept for later
            ' calls.
            If _settings Is Nothing Then _settings = New SettingsStore(Me, "StorageGroupSettings")
            Return _settings
        End Get
    End Property

    Public Property Setting(name As String) As Object
        Get
            Return Settings.Setting("", name)
        End Get
        Set(value As Object)
            Settings.Setting("", name) = value
        End Set
    End Property

    Public Function GetSetting(Of ValueType)(name As String) As ValueType
        Return Settings.GetSetting(Of ValueType)("", name)
    End Function

    Public Sub SetSetting(Of ValueType)(name As String, value As ValueType)
        Settings.SetSetting(Of ValueType)("", name, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ConnectionManager.Instance(_builder).Dispose()
    End Sub
End Class
