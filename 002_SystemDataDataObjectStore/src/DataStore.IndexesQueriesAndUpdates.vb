' The rest of DataStore: table and index set-up, reads, lookups by key, queries and updates.
Imports System.Data.SQLite

Partial Public Class DataStore(Of ObjectType)

    ''' <summary>
    ''' Builds a memory copy of source: a table in SQLite's temp schema, with the same storage group
    ''' and the same serialization and deserialization options, filled with the rows that match
    ''' filter. A Nothing or empty name becomes memory_{source name}_{current ticks}. _IsTempStore
    ''' and _Name are set before Init, because Init and every later statement take the schema and
    ''' the table name from them.
    ''' </summary>
    Friend Sub New(source As DataStore(Of ObjectType), filter As Condition(Of ObjectType).__.EndCondition, name As String)
        _IsTempStore = True
        Me.StorageGroup = source.StorageGroup
        Me.SerializationOptions = source.SerializationOptions
        Me.DeserializationOptions = source.DeserializationOptions
        _Name = If(String.IsNullOrEmpty(name), $"memory_{source.Name}_{Now.Ticks}", name)
        AddHandler Sorting.CollectionChanged, Sub(s, e) _orderBy.Length = 0
        Me.Init()
        Using cm = StorageGroup.CN.CreateCommand
            ' Only ID, OBJ and State are copied, so each row keeps its source ID. WhereSql gets no
            ' state here, so a Nothing filter copies every row, and the filter's parameters are
            ' bound to this same command.
            cm.CommandText = $"INSERT INTO temp.[{Me.Name}] (ID, OBJ, State) SELECT ID, OBJ, State FROM [{source.Name}] {WhereSql(cm, filter, Nothing, False)}"
            cm.ExecuteNonQuery()
        End Using
    End Sub

    Private ReadOnly Property IDataStore_StorageGroup As StorageGroup Implements IDataStore.StorageGroup
        Get
            Return StorageGroup
        End Get
    End Property

    ''' <summary>
    ''' Prefix put before the table name in every statement. A memory copy's table is then addressed
    ''' in the temp schema, and a normal store's in the default one.
    ''' </summary>
    Private ReadOnly Property Schema As String
        Get
            Return If(IsTempStore, "temp.", "")
        End Get
    End Property

    ''' <summary>
    ''' Creates the table if it is missing, with ID as the integer primary key and State defaulting
    ''' to 0. It then rebuilds the index name sets from the schema. On an existing table the CREATE
    ''' changes nothing.
    ''' </summary>
    Private Sub Init()
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = $"CREATE TABLE IF NOT EXISTS {Schema}[{Name}] (ID INTEGER PRIMARY KEY, OBJ BLOB, State INTEGER DEFAULT 0)"
            cm.ExecuteNonQuery()
        End Using
        LoadIndexes()
    End Sub

    ''' <summary>
    ''' Rebuilds both sets from scratch, matching names case-insensitively. An index counts as
    ''' unique when its stored statement begins with CREATE UNIQUE, which is what
    ''' CreateMultiPropertyIndex writes for unique = True.
    ''' </summary>
    Private Sub LoadIndexes()
        _indexes = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        _uniqueIndexNames = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        For Each ix In IndexInfo()
            _indexes.Add(ix.Item1)
            If ix.Item2.StartsWith("CREATE UNIQUE", StringComparison.OrdinalIgnoreCase) Then _uniqueIndexNames.Add(ix.Item1)
        Next
    End Sub

    ''' <summary>
    ''' Lazily reads this table's indexes from sqlite_master, or from sqlite_temp_master for a
    ''' memory copy, skipping rows whose sql is NULL. Only names with the Index_{Name}_ prefix are
    ''' kept, and they come back without it together with their SQL: on table Person,
    ''' Index_Person_Age comes back as (Age, CREATE ...). The command and reader stay open while the
    ''' caller enumerates.
    ''' </summary>
    Private Iterator Function IndexInfo() As IEnumerable(Of (String, String))
        Dim prefix = $"Index_{Name}_"
        Using cm = StorageGroup.CN.CreateCommand
            cm.Parameters.Add(New SQLiteParameter("@t", Name))
            cm.CommandText = $"SELECT name, sql FROM {If(IsTempStore, "sqlite_temp_master", "sqlite_master")} WHERE type = 'index' AND tbl_name = @t AND sql IS NOT NULL"
            Using r = cm.ExecuteReader()
                While r.Read()
                    Dim n = r.GetString(0)
                    If n.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) Then Yield (n.Substring(prefix.Length), r.GetString(1))
                End While
            End Using
        End Using
    End Function

    ''' <summary>
    ''' ToList runs the query at once, so the reader is closed before the list is returned.
    ''' </summary>
    Private Function GetIndexsSql() As IEnumerable(Of String)
        Return IndexInfo().Select(Function(__) __.Item2).ToList
    End Function

    ''' <summary>
    ''' Names come back without the prefix, e.g. LastName_FirstName for a two-property index.
    ''' </summary>
    Private Function GetIndexNames() As IEnumerable(Of String)
        Return IndexInfo().Select(Function(__) __.Item1).ToList
    End Function

    ''' <summary>
    ''' Runs caller-written SQL as it is, then rereads the schema, because the new index's name and
    ''' uniqueness are only known from the statement itself.
    ''' </summary>
    Private Sub CreateIndexFromSql(sql As String)
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = sql
            cm.ExecuteNonQuery()
        End Using
        LoadIndexes()
    End Sub

    Public Sub CreateIndex(propName As String, Optional unique As Boolean = False, Optional caseSensitive As Boolean = True, Optional descending As Boolean = False)
        CreateMultiPropertyIndex({propName}, unique, caseSensitive, descending)
    End Sub

    ''' <summary>
    ''' The index name joins the property names with underscores. Each column is the same GetValue
    ''' expression that key lookups write, so SQLite can use the index for them. For {LastName,
    ''' FirstName} on table Person the index is Index_Person_LastName_FirstName. caseSensitive =
    ''' False adds COLLATE NOCASE and descending adds DESC, both to every column.
    ''' </summary>
    Public Sub CreateMultiPropertyIndex(propNames As IEnumerable(Of String), Optional unique As Boolean = False, Optional caseSensitive As Boolean = True, Optional descending As Boolean = False)
        Dim indexName = String.Join("_", propNames)
        Dim cols = propNames.Select(Function(p) $"{ValueSql(p)}{If(caseSensitive, "", " COLLATE NOCASE")}{If(descending, " DESC", "")}")
        Using cm = StorageGroup.CN.CreateCommand
            ' A ] in the name is doubled so it stays inside the bracketed identifier. Because of
            ' IF NOT EXISTS, an index that already has this name is left as it was.
            cm.CommandText = $"CREATE {If(unique, "UNIQUE ", "")}INDEX IF NOT EXISTS {Schema}[Index_{Name}_{indexName.Replace("]", "]]")}] ON [{Name}] ({String.Join(", ", cols)})"
            cm.ExecuteNonQuery()
        End Using
        ' The sets are updated directly here instead of being reread from the schema.
        _indexes.Add(indexName)
        If unique Then _uniqueIndexNames.Add(indexName)
    End Sub

    ''' <summary>
    ''' Only memory copies can be dropped. The object cache is emptied along with the table, so no
    ''' cached object outlives its rows.
    ''' </summary>
    Public Sub DropMemoryCopy()
        If Not IsTempStore Then Throw New InvalidOperationException("Only a memory copy can be dropped.")
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = $"DROP TABLE IF EXISTS temp.[{Name}]"
            cm.ExecuteNonQuery()
        End Using
        _objectCache.Clear()
    End Sub

    ''' <summary>
    ''' Asks SQLite for the row count on every read; nothing is cached.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Using cm = StorageGroup.CN.CreateCommand
                cm.CommandText = $"SELECT count(*) FROM {Schema}[{Name}]"
                Return CInt(cm.ExecuteScalar())
            End Using
        End Get
    End Property

    ' The name stays in the text, as in Upsert: SQLite uses the index on this expression only for the same text, not for a parameter.
    Private Function ValueSql(propName As String) As String
        ' When PropField returns a member, that member's Name is written in place of propName;
        ' otherwise propName is used as given. Single quotes are doubled for the SQL literal, so
        ' it's becomes 'it''s'.
        Dim m = PropField(propName)
        Return $"GetValue([OBJ], '{If(m Is Nothing, propName, m.Name).Replace("'", "''")}')"
    End Function

    ' The same forms GetValue hands to SQL, so a bound key compares equal to the stored value.
    Private Shared Function SqlValue(v As Object) As Object
        ' Date becomes its Ticks as a Long, Guid its lowercase hyphenated 36-character text,
        ' Version its text, and Boolean 1 or 0. Anything else, Nothing included, passes through
        ' unchanged.
        If TypeOf v Is Date Then Return CDate(v).Ticks
        If TypeOf v Is Guid Then Return CType(v, Guid).ToString("d")
        If TypeOf v Is Version Then Return v.ToString
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        Return v
    End Function

    ''' <summary>
    ''' Joins the condition and the state test with AND, each in parentheses, and adds their
    ''' parameters to cm, so the returned text only works with that command. A leading WHERE in the
    ''' condition's SQL is cut off. With BitMask, every bit of ObjectState must be set: State 6
    ''' matches ObjectState 4 (6 &amp; 4 = 4) but not 5 (6 &amp; 5 = 4). With neither part, the
    ''' result is an empty string and no rows are filtered out.
    ''' </summary>
    Private Function WhereSql(cm As SQLiteCommand, where As Condition(Of ObjectType).__.EndCondition, ObjectState As Long?, BitMask As Boolean) As String
        Dim parts As New List(Of String)
        If where IsNot Nothing Then
            Dim s = where.SQL.Trim
            If s.StartsWith("WHERE", StringComparison.OrdinalIgnoreCase) Then s = s.Substring(5)
            parts.Add($"({s})")
            For Each p In where.Paramerers
                cm.Parameters.Add(New SQLiteParameter(p.ID, p.Value))
            Next
        End If
        If ObjectState.HasValue Then
            cm.Parameters.Add(New SQLiteParameter("@state", ObjectState.Value))
            parts.Add(If(BitMask, "(State & @state) = @state", "State = @state"))
        End If
        Return If(parts.Count, " WHERE " & String.Join(" AND ", parts), "")
    End Function

    Private Function KeysSql(cm As SQLiteCommand, keys As IEnumerable(Of (String, Object))) As String
        Dim parts As New List(Of String)
        For Each k In keys
            Dim p = "@key" & parts.Count
            cm.Parameters.Add(New SQLiteParameter(p, SqlValue(k.Item2)))
            parts.Add($"{ValueSql(k.Item1)} IS {p}")
        Next
        If parts.Count = 0 Then Throw New ArgumentException("At least one key is needed.")
        Return " WHERE " & String.Join(" AND ", parts)
    End Function

    ''' <summary>
    ''' Returns column from one matching row, or Nothing when no row matches or the value is NULL.
    ''' When the keys match several rows, LIMIT 1 without ORDER BY picks any one of them. column is
    ''' written into the SQL text as it is.
    ''' </summary>
    Private Function ScalarByKeys(column As String, keys As IEnumerable(Of (String, Object))) As Object
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = $"SELECT {column} FROM {Schema}[{Name}]{KeysSql(cm, keys)} LIMIT 1"
            Dim r = cm.ExecuteScalar()
            Return If(r Is DBNull.Value, Nothing, r)
        End Using
    End Function

    Public Function FindObjectID(uniqueKeyName As String, uniqueKeyValue As Object) As Long
        Return FindObjectID({(uniqueKeyName, uniqueKeyValue)})
    End Function

    ''' <summary>
    ''' Returns 0 when no row matches the keys.
    ''' </summary>
    Public Function FindObjectID(uniqueProps As IEnumerable(Of (String, Object))) As Long
        Return CLng(If(ScalarByKeys("ID", uniqueProps), 0L))
    End Function

    ''' <summary>
    ''' A non-zero ID counts as True, and the object is then read through Item, so the cache is
    ''' checked first. No match gives Nothing.
    ''' </summary>
    Public Function FindObject(uniqueProps As IEnumerable(Of (String, Object))) As ObjectType
        Dim id = FindObjectID(uniqueProps)
        If id Then Return Me(id)
        Return Nothing
    End Function

    ''' <summary>
    ''' Lazily yields the IDs of matching rows in the current sort order. The command and reader
    ''' stay open until the enumeration ends.
    ''' </summary>
    Public Iterator Function FindObjectIDs(where As Condition(Of ObjectType).__.EndCondition, Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False) As IEnumerable(Of Long)
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = $"SELECT ID FROM {Schema}[{Name}]{WhereSql(cm, where, ObjectState, BitMask)}{GetOrderBy()}"
            Using r = cm.ExecuteReader()
                While r.Read()
                    Yield r.GetInt64(0)
                End While
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Reads a meta column as INTEGER ticks and turns it into a UTC Date. No matching row, or a
    ''' NULL value, gives Date.MinValue.
    ''' </summary>
    Private Function MetaDate(column As String, keys As IEnumerable(Of (String, Object))) As Date
        Dim v = ScalarByKeys($"CAST({column} AS INTEGER)", keys)
        Return If(v Is Nothing, Date.MinValue, New Date(CLng(v), DateTimeKind.Utc))
    End Function

    ''' <summary>
    ''' Single-key form: the pair is wrapped in a one-element array for the multi-key lookup.
    ''' </summary>
    Public ReadOnly Property WhenChanged(uniqueKeyName As String, uniqueKeyValue As Object) As DateTime
        Get
            Return MetaDate("WhenChanged", {(uniqueKeyName, uniqueKeyValue)})
        End Get
    End Property

    Public ReadOnly Property WhenChanged(uniqueProps As IEnumerable(Of (String, Object))) As DateTime
        Get
            Return MetaDate("WhenChanged", uniqueProps)
        End Get
    End Property

    Public ReadOnly Property WhenCreated(uniqueKeyName As String, uniqueKeyValue As Object) As DateTime
        Get
            Return MetaDate("WhenCreated", {(uniqueKeyName, uniqueKeyValue)})
        End Get
    End Property

    Public ReadOnly Property WhenCreated(uniqueProps As IEnumerable(Of (String, Object))) As DateTime
        Get
            Return MetaDate("WhenCreated", uniqueProps)
        End Get
    End Property

    ''' <summary>
    ''' Deserializes a stored OBJ blob with the store's DeserializationOptions; the DataObject is
    ''' disposed once the object is built.
    ''' </summary>
    Private Function ToObject(bytes As Byte()) As ObjectType
        Using d = DataObject.FromBytes(bytes)
            Return d.ToObject(Of ObjectType)(DeserializationOptions)
        End Using
    End Function

    ''' <summary>
    ''' Get returns the cached object for id when there is one; otherwise it deserializes the stored
    ''' blob. A missing row or a non-blob value gives Nothing, and objects read here are not added
    ''' to the cache. Set writes through Update, which does cache the value.
    ''' </summary>
    Default Public Property Item(id As Long) As ObjectType
        Get
            Dim o As ObjectType = Nothing
            If _objectCache.TryGetValue(id, o) Then Return o
            Using cm = StorageGroup.CN.CreateCommand
                cm.Parameters.Add(New SQLiteParameter("@id", id))
                cm.CommandText = $"SELECT OBJ FROM {Schema}[{Name}] WHERE ID = @id"
                Dim b = cm.ExecuteScalar()
                If TypeOf b Is Byte() Then Return ToObject(b)
                Return Nothing
            End Using
        End Get
        Set(value As ObjectType)
            Update({(id, value)})
        End Set
    End Property

    ''' <summary>
    ''' Serializes and writes each (ID, object) pair. It can also change State, where ObjectState =
    ''' -1 leaves it alone, and it stamps WhenChanged when the store has that meta property. Items
    ''' go in batches of batchUpdateSize, each in its own transaction: 45 items with size 20 give
    ''' batches of 20, 20 and 5. A failure rolls back only its own batch, earlier batches stay
    ''' committed, and the exception is rethrown. Returns the total rows changed, so an ID with no
    ''' row adds 0.
    ''' </summary>
    Public Function Update(items As IEnumerable(Of (Long, ObjectType)), Optional ObjectState As Long = -1, Optional batchUpdateSize As Byte = 20, Optional ObjectStateOperator As StateOperators = StateOperators.SetValue) As Long
        Dim sql = $"UPDATE {Schema}[{Name}] SET OBJ = @value{If(ObjectState = -1, "", ", State = " & GetStateOperation(ObjectState, ObjectStateOperator))}{If(HasWhenChangedMetaProperty, ", WhenChanged = DotNetUTC()", "")} WHERE ID = @id"
        Dim list = items.ToList
        Dim r As Long
        ' Math.Max turns a size of 0 into 1; a Step of 0 would never advance.
        For start = 0 To list.Count - 1 Step Math.Max(1, CInt(batchUpdateSize))
            Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
                Dim rollback = False
                Try
                    Using cm = StorageGroup.CN.CreateCommand
                        cm.Transaction = t
                        cm.CommandText = sql
                        ' Both parameters are created once and given new values for each item, so
                        ' one command serves the whole batch.
                        cm.Parameters.Add(New SQLiteParameter("@value", New Byte() {}))
                        cm.Parameters.Add(New SQLiteParameter("@id", 0L))
                        For Each it In list.Skip(start).Take(Math.Max(1, CInt(batchUpdateSize)))
                            cm.Parameters("@value").Value = DataObject.FromObject(it.Item2, SerializationOptions).ToBytes()
                            cm.Parameters("@id").Value = it.Item1
                            r += cm.ExecuteNonQuery()
                            ' The object passed in is cached under its ID as each row is written.
                            _objectCache(it.Item1) = it.Item2
                        Next
                    End Using
                Catch ex As Exception
                    ' The rollback flag stops Finally from committing a transaction that was just
                    ' rolled back; on success, Finally commits.
                    t.Rollback()
                    rollback = True
                    Throw
                Finally
                    If Not rollback Then t.Commit()
                End Try
            End Using
        Next
        Return r
    End Function

    ''' <summary>
    ''' The one query behind the iteration, range and single-item methods. A store without a
    ''' WhenChanged or WhenCreated property selects the literal 0 instead, so columns 3 and 4 always
    ''' exist and give Dates of 0 ticks. Each tuple is (ID, object, State, WhenChanged,
    ''' WhenCreated), with both dates in UTC.
    ''' </summary>
    Private Iterator Function Query(where As Condition(Of ObjectType).__.EndCondition, ObjectState As Long?, BitMask As Boolean, orderBy As String, limit As Integer, offset As Integer, Optional ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of (Long, ObjectType, Long, Date, Date))
        Dim meta = $"{If(HasWhenChangedMetaProperty, "WhenChanged", "0")}, {If(HasWhenCreatedMetaProperty, "WhenCreated", "0")}"
        Using cm = StorageGroup.CN.CreateCommand
            Dim filter = WhereSql(cm, where, ObjectState, BitMask)
            Dim total = 0
            ' The total is counted only when a progress callback is given. It uses the same filter
            ' and parameters and ignores limit and offset.
            If ProgressDelegate.Item2 IsNot Nothing Then
                cm.CommandText = $"SELECT count(*) FROM {Schema}[{Name}]{filter}"
                total = CInt(cm.ExecuteScalar())
            End If
            ' cm keeps the filter's parameters from WhereSql. SQLite treats LIMIT -1 as no limit.
            cm.CommandText = $"SELECT ID, OBJ, State, {meta} FROM {Schema}[{Name}]{filter}{orderBy} LIMIT @limit OFFSET @offset"
            cm.Parameters.Add(New SQLiteParameter("@limit", limit))
            cm.Parameters.Add(New SQLiteParameter("@offset", offset))
            Dim n = 0
            Using r = cm.ExecuteReader()
                While r.Read()
                    n += 1
                    ' The callback gets (rows read so far, total) every Item1 rows, before that
                    ' row is yielded; an Item1 of 0 or less counts as 1. With Item1 = 100 it fires
                    ' at rows 100, 200 and so on.
                    If ProgressDelegate.Item2 IsNot Nothing AndAlso n Mod Math.Max(1, ProgressDelegate.Item1) = 0 Then ProgressDelegate.Item2.Invoke(n, total)
                    Yield (r.GetInt64(0), ToObject(r.GetValue(1)), r.GetInt64(2), New Date(r.GetInt64(3), DateTimeKind.Utc), New Date(r.GetInt64(4), DateTimeKind.Utc))
                End While
            End Using
        End Using
    End Function

    Public Function IterateWithMetaDates(Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False, Optional ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of (Long, ObjectType, Long, Date, Date))
        Return Query(Nothing, ObjectState, BitMask, GetOrderBy(), -1, 0, ProgressDelegate)
    End Function

    Public Function IterateWithMetaDates(where As Condition(Of ObjectType).__.EndCondition, Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False, Optional ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of (Long, ObjectType, Long, Date, Date))
        Return Query(where, ObjectState, BitMask, GetOrderBy(), -1, 0, ProgressDelegate)
    End Function

    ''' <summary>
    ''' Yields rows zeroBasedStartIndex + 1 through zeroBasedStartIndex + returnCount in the current
    ''' sort order: start 40 with count 20 gives rows 41 to 60.
    ''' </summary>
    Public Iterator Function ItemRangeByIndexWithMetaDates(zeroBasedStartIndex As Integer, returnCount As Integer, Optional where As Condition(Of ObjectType).__.EndCondition = Nothing) As IEnumerable(Of (Long, ObjectType, Long, Date, Date))
        For Each t In Query(where, Nothing, False, GetOrderBy(), returnCount, zeroBasedStartIndex)
            Yield t
        Next
    End Function

    ''' <summary>
    ''' An empty result gives the default tuple (0, Nothing, 0).
    ''' </summary>
    Public Function First(Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False) As (Long, ObjectType, Long)
        Dim t = Query(Nothing, ObjectState, BitMask, GetOrderBy(), 1, 0).FirstOrDefault
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    ''' <summary>
    ''' Last means the highest ID, whatever the current sort order.
    ''' </summary>
    Public Function Last() As (Long, ObjectType, Long)
        Dim t = Query(Nothing, Nothing, False, " ORDER BY ID DESC", 1, 0).FirstOrDefault
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    Public Function Last(ObjectState As Long, Optional BitMask As Boolean = False) As (Long, ObjectType, Long)
        Dim t = Query(Nothing, ObjectState, BitMask, " ORDER BY ID DESC", 1, 0).FirstOrDefault
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    ''' <summary>
    ''' An index past the end gives (0, Nothing, 0).
    ''' </summary>
    Public Function ItemAtIndex(zeroBasedIndex As Integer) As (Long, ObjectType, Long)
        Dim t = Query(Nothing, Nothing, False, GetOrderBy(), 1, zeroBasedIndex).FirstOrDefault
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    ''' <summary>
    ''' Reads one property per row straight from each stored DataObject by name, without building
    ''' ObjectType, in the current sort order. The value is read before the Yield, and the
    ''' DataObject is disposed when the enumeration moves on.
    ''' </summary>
    Public Iterator Function IterateProp(propName As String, Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False) As IEnumerable(Of (Long, Object)) Implements IDataStore.IterateProp
        Using cm = StorageGroup.CN.CreateCommand
            cm.CommandText = $"SELECT ID, OBJ FROM {Schema}[{Name}]{WhereSql(cm, Nothing, ObjectState, BitMask)}{GetOrderBy()}"
            Using r = cm.ExecuteReader()
                While r.Read()
                    Using d = DataObject.FromBytes(r.GetValue(1))
                        Yield (r.GetInt64(0), d(propName))
                    End Using
                End While
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Distinct, and the grouping below, run in memory over every matching row and compare values
    ''' with their own Equals.
    ''' </summary>
    Public Function IteratePropDistinct(propName As String, Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False) As IEnumerable(Of Object) Implements IDataStore.IteratePropDistinct
        Return IterateProp(propName, ObjectState, BitMask).Select(Function(__) __.Item2).Distinct
    End Function

    Public Function IteratePropDistinctWithCounts(propName As String, Optional ObjectState As Long? = Nothing, Optional BitMask As Boolean = False) As IEnumerable(Of (Object, Integer)) Implements IDataStore.IteratePropDistinctWithCounts
        ' Gives each distinct value with the number of rows holding it, in order of first
        ' appearance.
        Return IterateProp(propName, ObjectState, BitMask).GroupBy(Function(__) __.Item2).Select(Function(g) (g.Key, g.Count))
    End Function
End Class
