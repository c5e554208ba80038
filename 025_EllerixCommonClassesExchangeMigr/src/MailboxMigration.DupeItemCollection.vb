' Keeps a disk-backed table of copied items, one row per source entry ID, so a migration can tell
' which items it has already copied, across runs. The constructor opens or creates a storage file
' in the application's CopyHistoryTables folder, registers entry-ID conversion, indexes
' SourceEntryID and seeds the store settings. Add upserts rows and, on the first write by each
' instance, gives the store a fresh LastUpdateID; the pseudo key "id" writes that setting instead
' of a row. Dispose closes the store and can delete its file.
#If NODISTRIBUTION = "" Then

Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Server

Partial Public Class MailboxMigration

    Partial Public Class DupeItemCollection
        Implements IDictionary(Of String, DupeTableItem), IDisposable

        ''' <summary>
        ''' The storage file opened by SetupClass; it holds both the item table and the named
        ''' settings (StoreID, StoreLastUse, LastUpdateID).
        ''' </summary>
        Private store As Data.DataObjectStore.StorageGroup
        Private dupeTable As Data.DataObjectStore.DataStore(Of DupeTableItem)
        Private storeID As Guid
        Private storeLastUse As DateTime
        Private storeFolder As String
        Private storeFileName As String
        Private itemDictionary As Dictionary(Of String, DupeTableItem)
        ''' <summary>
        ''' False until this instance first upserts a row; it limits LastUpdateID regeneration to
        ''' one per instance, not one per item.
        ''' </summary>
        Private dirty As Boolean
        Private _deleteDiskCacheOnDispose As Boolean

        ''' <summary>
        ''' Looks for the name exactly as given. SetupClass appends ".dtstg", so pass the full file
        ''' name, extension included, to find a store the constructor made. The path is built by
        ''' plain concatenation and needs ApplicationBase to end with a separator.
        ''' </summary>
        Public Shared Function CacheFileExists(dtFileName As String) As Boolean
            Return IO.File.Exists(String.Format("{0}CopyHistoryTables\{1}", AppDomain.CurrentDomain.SetupInformation.ApplicationBase, dtFileName))
        End Function

        Private Sub SetupClass(dtfilename As String)
            itemDictionary = New Dictionary(Of String, DupeTableItem)()
            storeFolder = AppDomain.CurrentDomain.SetupInformation.ApplicationBase & "CopyHistoryTables"
            ' The extension is added here, so the constructor takes the bare name, e.g. "mbx1"
            ' opens "mbx1.dtstg".
            storeFileName = dtfilename & ".dtstg"
            ' Creating the folder first lets the file-based store open on a first run.
            If Not IO.Directory.Exists(storeFolder) Then IO.Directory.CreateDirectory(storeFolder)
            store = Data.DataObjectStore.StorageGroup.NewFileBasedStore(storeFileName, storeFolder, "", True)
            dupeTable = store.CreateStore(Of DupeTableItem)(True)
            ' TargetEntryID is persisted as its string form and converted back on load; both
            ' directions must agree or stored rows cannot be read back.
            dupeTable.SerializationOptions.AddSerializer(Of Mapi.NET.EntryID)("TargetEntryID", Function(e) e.ToString())
            dupeTable.DeserializationOptions.AddDeserializer(Of Mapi.NET.EntryID)("TargetEntryID", Function(s As String) CType(s, Mapi.NET.EntryID))
            ' Rows are located by SourceEntryID; Add's Upsert and Contains' ObjectExists both look
            ' up through this column.
            dupeTable.CreateIndex("SourceEntryID", True, True, False)
            ' Each setting is seeded only when it reads back unset (Guid.Empty or
            ' DateTime.MinValue), so reopening an existing file keeps its identity and first-use
            ' time.
            storeID = store.Setting("StoreID")
            If storeID = Guid.Empty Then
                storeID = Guid.NewGuid()
                store.Setting("StoreID") = storeID
            End If
            storeLastUse = store.Setting("StoreLastUse")
            If storeLastUse = DateTime.MinValue Then
                storeLastUse = DateTime.UtcNow
                store.Setting("StoreLastUse") = storeLastUse
            End If
            If store.GetSetting(Of Guid)("LastUpdateID") = Guid.Empty Then
                store.SetSetting(Of Guid)("LastUpdateID", Guid.NewGuid())
            End If
        End Sub

        Public Sub New(dtFileName As String)
            SetupClass(dtFileName)
        End Sub

        Public Property DeleteDiskCacheOnDispose As Boolean
            Get
                Return _deleteDiskCacheOnDispose
            End Get
            Set(value As Boolean)
                _deleteDiskCacheOnDispose = value
            End Set
        End Property

#Region " IDisposable Support "
        Private disposedValue As Boolean = False        ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The guard and the flag set below make a second Dispose call do nothing. The store is
            ' closed whether or not the call came from Dispose().
            If Not Me.disposedValue Then
                store.Dispose()
                ' The collection and finalizer wait come before the delete, so that objects still
                ' holding the file can release it first.
                GC.Collect()
                GC.WaitForPendingFinalizers()
                If _deleteDiskCacheOnDispose Then
                    Try
                        ' Errors from the delete are swallowed, so a failed delete leaves the file
                        ' behind without raising.
                        IO.File.Delete(IO.Path.Combine(storeFolder, storeFileName))
                    Catch ex As Exception
                        'gonna do NOTHING
                    End Try
                End If
            End If
            Me.disposedValue = True
        End Sub

        Public ReadOnly Property IsDisposed() As Boolean
            Get
                Return disposedValue
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub

#End Region


        Public Sub Add(item As KeyValuePair(Of String, DupeTableItem)) Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).Add
            ' Matches "id" exactly (Contains ignores case). The value's TargetEntryID must parse
            ' as a GUID or Guid.Parse throws; no row is stored and dirty is not touched.
            If item.Key = "id" Then
                store.Setting("LastUpdateID") = Guid.Parse(item.Value.TargetEntryID)
                Return
            End If
            ' The row is keyed by the value's SourceEntryID, not by the dictionary key, so a
            ' second item with the same source ID replaces the first.
            dupeTable.Upsert("SourceEntryID", item.Value)
            If Not dirty Then
                dirty = True
                ' Runs once per instance: after the first real upsert, later Adds leave
                ' LastUpdateID alone.
                store.Setting("LastUpdateID") = Guid.NewGuid()
            End If
        End Sub

        Public Sub Add(key As String, value As DupeTableItem) Implements IDictionary(Of String, DupeTableItem).Add
            Me.Add(New KeyValuePair(Of String, DupeTableItem)(key, value))
        End Sub

        Public Sub AddRange(ParamArray Items() As System.Collections.Generic.KeyValuePair(Of String, DupeTableItem))
            For Each i In Items
                Add(i)
            Next
        End Sub

        Public Sub Clear() Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).Clear
            ' Empties only the table; the settings and the dirty flag stay as they are.
            dupeTable.RemoveAll()
        End Sub

        Public Function Contains(item As KeyValuePair(Of String, DupeTableItem)) As Boolean Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).Contains
            ' Any key equal to "id" in any case reports True without a lookup.
            If item.Key.Equals("id", StringComparison.OrdinalIgnoreCase) Then
                Return True
            Else
                ' Looks up the value's SourceEntryID; the key string is not consulted.
                Return dupeTable.ObjectExists("SourceEntryID", item.Value.SourceEntryID)
            End If
        End Function

        Private Sub CopyTo(array() As KeyValuePair(Of String, DupeTableItem), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).CopyTo

        End Sub

        Public Function Remove(item As KeyValuePair(Of String, DupeTableItem)) As Boolean Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).Remove
            ' Only the key is used; the value in the pair plays no part.
            Return Remove(item.Key)
        End Function

        Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).Count
            Get
                ' Counts table rows only, so an "id" pseudo entry never adds to it.
                Return dupeTable.Count
            End Get
        End Property

        Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of String, DupeTableItem)).IsReadOnly
            Get
                Return False
            End Get
        End Property

    End Class

End Class

#End If
