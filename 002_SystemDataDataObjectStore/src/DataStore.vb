' Stores objects of one .NET type as serialized blobs in a single SQLite table, one row per object
' with an integer ID and a State number. It also keeps an in-memory cache of the instances it has
' written. A shared constructor reflects over the type once to find its parameterless constructor
' and to build a case-insensitive map of its properties and fields. The insert, delete and schema
' methods each run in a ReadCommitted transaction on the StorageGroup connection, and each commits
' in a Finally block unless its Catch has already rolled back. Key lookups funnel through
' overloads into a list of (name, value) pairs, and the typed Iterate family narrows
' IterateWithMetaDates. The private IDataStore_ members expose the same operations with Object in
' place of the element type.
Imports Fasterflect
Imports System.Linq.Expressions, System.Runtime.CompilerServices
Imports System.Data.SQLite
Imports System.Reflection
Imports System.Threading

<System.Diagnostics.CodeAnalysis.SuppressMessage("Usage", "CA1806: DoNotIgnoreMethodResults")>
Partial Public Class DataStore(Of ObjectType)
    Implements IDataStore

    ''' <summary>
    ''' Parameterless constructor chosen by the shared constructor. It is shared by every DataStore
    ''' of the same closed ObjectType.
    ''' </summary>
    Friend Shared CC As ConstructorInfo 'Constructor
    ''' <summary>
    ''' Cached GetType(ObjectType). It drives the reflection lookups and is the default store name
    ''' through its FullName.
    ''' </summary>
    Friend Shared OT As Type = GetType(ObjectType)
    ''' <summary>
    ''' Runs once per closed ObjectType. For a generic type it walks every zero-parameter
    ''' constructor and keeps the last one, so CC stays Nothing if there is none; otherwise
    ''' Fasterflect's Constructor() looks up the parameterless one. It then fills _propsAndFields,
    ''' whose initializer has already run because shared field initializers execute before the
    ''' shared constructor body.
    ''' </summary>
    Shared Sub New()
        If OT.IsGenericType Then
            For Each C In OT.Constructors.Where(Function(__) __.Parameters.Count = 0)
                CC = C
            Next
        Else
            CC = OT.Constructor()
        End If

        For Each prop In OT.GetProperties()
            ' Indexers have index parameters and cannot be read by name alone, so they are left
            ' out of the map.
            If prop.GetIndexParameters().Length <> 0 Then Continue For
            _propsAndFields(prop.Name) = prop

        Next

        ' Fields are added after properties and the map ignores case, so a field whose name
        ' matches a property, even in a different case, replaces that property's entry.
        For Each field In OT.GetFields()
            _propsAndFields(field.Name) = field
        Next
    End Sub

    ''' <summary>
    ''' Supplies the SQLite connection CN that every command and transaction here uses, and the
    ''' BulkInsertBatchSize read by BulkInsert.
    ''' </summary>
    Public ReadOnly Property StorageGroup As StorageGroup

    ''' <summary>
    ''' Table name used in every SQL statement here. It is also embedded in index and trigger names
    ''' such as Index_{Name}_{prop} and TRGGR_{Name}_whenChanged.
    ''' </summary>
    Public ReadOnly Property Name As String

    Public ReadOnly Property DataType As Type Implements IDataStore.DataType
        Get
            Return OT
        End Get
    End Property

    ''' <summary>
    ''' Returns the live Values view of the shared map, so all stores of the same ObjectType see the
    ''' same members.
    ''' </summary>
    Public ReadOnly Property PropsAndFields As IEnumerable(Of MemberInfo)
        Get
            Return _propsAndFields.Values
        End Get
    End Property

    ''' <summary>
    ''' Shared across all stores of this ObjectType and keyed with OrdinalIgnoreCase, so "name" and
    ''' "Name" find the same entry.
    ''' </summary>
    Private Shared _propsAndFields As New Dictionary(Of String, MemberInfo)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Maps row IDs to the instances this store wrote. Insert, BulkInsert and Upsert add entries
    ''' and Remove drops one. RemoveAll and ClearObjectCache empty it, and a failed BulkInsert batch
    ''' removes its own IDs after rolling back.
    ''' </summary>
    Private ReadOnly _objectCache As New Dictionary(Of Long, ObjectType)
    Private serialize As Func(Of ObjectType, DataObject)
    Private deserialize As Func(Of DataObject, ObjectType)
    Private _indexes As HashSet(Of String)
    ''' <summary>
    ''' Upsert refuses any key name, or underscore-joined key list, that is not in this set.
    ''' </summary>
    Private _uniqueIndexNames As HashSet(Of String)
    ''' <summary>
    ''' Tri-state cache. It is Nothing until HasWhenChangedMetaProperty queries the schema, and
    ''' CreateWhenChangedMetaProperty sets it True once the column is there. The field below works
    ''' the same way for WhenCreated.
    ''' </summary>
    Private _hasWhenChangedMetaProperty As Boolean?
    Private _hasWhenCreatedMetaProperty As Boolean?

    ''' <summary>
    ''' Looks the name up case-insensitively and returns the property type or field type. For an
    ''' unknown name the function ends without a Return and so yields Nothing.
    ''' </summary>
    Public Function GetPropFieldType(ByVal name As String) As Type
        Dim t As MemberInfo = Nothing
        If _propsAndFields.TryGetValue(name, t) Then
            If t.MemberType = MemberTypes.Property Then
                Return DirectCast(t, PropertyInfo).PropertyType
            ElseIf t.MemberType = MemberTypes.Field Then
                Return DirectCast(t, FieldInfo).FieldType
            End If
        End If
    End Function

    ''' <summary>
    ''' Unlike GetPropFieldType this returns the MemberInfo itself, or Nothing when the name is not
    ''' in the map.
    ''' </summary>
    Public Function PropField(name As String) As MemberInfo
        Dim r As MemberInfo = Nothing
        DataStore(Of ObjectType)._propsAndFields.TryGetValue(name, r)
        Return r
    End Function

    ''' <summary>
    ''' Entry point for building a Condition(Of ObjectType). The EndCondition type nested in it is
    ''' what FindFirstObjectID, the filtered Iterate overloads and CreateMemoryCopy accept.
    ''' </summary>
    Public ReadOnly Property Where As Condition(Of ObjectType).__.PropName
        Get
            Return Condition(Of ObjectType).Where
        End Get
    End Property
    ''' <summary>
    ''' Only forgets cached instances; the stored rows are untouched.
    ''' </summary>
    Public Sub ClearObjectCache()
        _objectCache.Clear()
    End Sub
    Public Function CreateMemoryCopy(ByVal Filter As Condition(Of ObjectType).__.EndCondition, Optional Name As String = "") As DataStore(Of ObjectType)
        ' Hands this store, the filter and the optional name to the copy constructor.
        Return New DataStore(Of ObjectType)(Me, Filter, Name)
    End Function

    Public Function CreateMemoryCopy(Optional Name As String = "") As DataStore(Of ObjectType)
        ' Same as the filtered form but passes Nothing as the filter.
        Return New DataStore(Of ObjectType)(Me, Nothing, Name)
    End Function

    <Obsolete("Use the 'DropMemoryCopy()' method instead for naming consistency with CreateMemoryCopy()")>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub DropTempStore()
        DropMemoryCopy()
    End Sub

    Public ReadOnly Property IsTempStore As Boolean

    Friend Sub New(ByVal sg As StorageGroup)
        ' The name defaults to the type's full name, so two stores of one type on one StorageGroup
        ' address the same table unless a name is given.
        Me.New(sg, OT.FullName)
    End Sub

    Friend Sub New(ByVal sg As StorageGroup, name As String)
        Me.StorageGroup = sg
        Me.SerializationOptions = New DataObjectSerializationOptions
        Me.DeserializationOptions = New DataObjectDeserializationOptions
        _Name = name

        ' Any change to Sorting empties the cached ORDER BY text, so GetOrderBy rebuilds it on its
        ' next call.
        AddHandler Sorting.CollectionChanged, Sub(s, e) _orderBy.Length = 0

        ' Init runs last, after the StorageGroup, the name and both option objects are set.
        Me.Init()
    End Sub

    ''' <summary>
    ''' Passed to DataObject.FromObject on every insert path in this file.
    ''' </summary>
    Public Property SerializationOptions As DataObjectSerializationOptions
    Public Property DeserializationOptions As DataObjectDeserializationOptions
    Public ReadOnly Property Sorting As New ObjectModel.ObservableCollection(Of Sort)
    Private _orderBy As New Text.StringBuilder
    ''' <summary>
    ''' Builds the ORDER BY clause from Sorting and caches it in _orderBy, returning a non-empty
    ''' buffer as is. Example: one Sort on Name, not case-sensitive, Descending, yields " Order By
    ''' GetValue([OBJ], 'Name') COLLATE NOCASE  DESC". With an empty Sorting the result is an empty
    ''' string, which is rebuilt on each call.
    ''' </summary>
    Private Function GetOrderBy() As String
        Dim orderBy As Text.StringBuilder = Me._orderBy
        ' The Integer Length converts to Boolean, so any non-zero length means a cached clause is
        ' ready.
        If orderBy.Length Then Return orderBy.ToString()
        orderBy = New Text.StringBuilder()
        Me._orderBy = orderBy
        If Sorting.Count Then
            orderBy.Append(" Order By ")
            For Each sortItem In Sorting
                ' Single quotes in the property name are doubled so the name stays inside the SQL
                ' string literal.
                orderBy.AppendFormat(" GetValue([OBJ], '{0}') {1} {2},", Replace(sortItem.PropName, "'", "''"), If(sortItem.CaseSensitive, "", "COLLATE NOCASE "), If(sortItem.Order = SqlClient.SortOrder.Descending, "DESC", ""))
            Next
            ' Drops the trailing comma left by the last sort item.
            orderBy.Length -= 1
        End If
        Return orderBy.ToString()
    End Function

    Public Function FindFirstObjectID(ByVal where As Condition(Of ObjectType).__.EndCondition, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As Long
        ' FirstOrDefault yields 0 when nothing matches, so 0 means not found.
        Return FindObjectIDs(where, ObjectState, BitMask).FirstOrDefault
    End Function

    Public Function FindObject(uniqueKeyName As String, uniqueKeyValue As Object) As ObjectType

        Dim id = FindObjectID(uniqueKeyName, uniqueKeyValue)
        ' A Long used as a condition is true when non-zero, and 0 is the not-found ID. Me(id)
        ' reads the default Item property.
        If id Then Return Me(id)
        Return Nothing

    End Function

    Public Function ObjectExists(uniqueKeyName As String, uniqueKeyValue As Object) As Boolean

        Return FindObjectID(uniqueKeyName, uniqueKeyValue) <> 0

    End Function

    ''' <summary>
    ''' Pairs keys with values by position. Example: keys {"A","B"} with values {1, 2} become
    ''' [("A",1), ("B",2)]. Mismatched counts throw ArrayTypeMismatchException before any lookup.
    ''' </summary>
    Public Function FindObjectID(multiPropKeys As IEnumerable(Of String), multipPropValues As IEnumerable) As Long

        Dim multiPropKeyValues As New List(Of (String, Object))

        ' Copying into an ArrayList gives indexed access to an untyped IEnumerable, which is read
        ' once here.
        Dim multiPropValuesArray As New ArrayList(multipPropValues)
        If multiPropKeys.Count <> multiPropValuesArray.Count Then Throw New ArrayTypeMismatchException("The key and value parameters must have the same number of elements.")

        Dim i = 0

        For Each key In multiPropKeys
            multiPropKeyValues.Add((key, multiPropValuesArray(i)))
            i = i + 1
        Next

        Return FindObjectID(multiPropKeyValues)

    End Function

    'This is for multiple unique key values

    Public Function FindObjectID(ParamArray uniqueProps() As (String, Object)) As Long

        ' A missing or empty pair list is rejected. The cast then hands the array to the overload
        ' that takes a sequence of pairs, rather than calling this ParamArray overload again.
        If uniqueProps Is Nothing OrElse uniqueProps.Length = 0 Then Throw New ArgumentException("The 'uniqueProps' parameter cannot be null or empty.")

        Return FindObjectID(CType(uniqueProps, IEnumerable(Of (String, Object))))

    End Function

    Public Function FindObjectID(uniqueProps As IEnumerable(Of KeyValuePair(Of String, Object))) As Long

        ' Converts each KeyValuePair to a (String, Object) tuple. Select is lazy, so the source is
        ' read only when the tuple overload enumerates it.
        Return FindObjectID(uniqueProps.Select(Of (String, Object))(Function(__) (__.Key, __.Value)))

    End Function

    ''' <summary>
    ''' Same positional pairing as the matching FindObjectID overload, but it resolves to the object
    ''' rather than its ID.
    ''' </summary>
    Public Function FindObject(ByVal multiPropKeys As IEnumerable(Of String), ByVal multipPropValues As IEnumerable) As ObjectType
        Dim pkv As New List(Of (String, Object))
        Dim al As New ArrayList(multipPropValues)
        If System.Linq.Enumerable.Count(multiPropKeys) <> al.Count Then Throw New ArrayTypeMismatchException("The key and value parameters must have the same number of elements.")
        Dim i As Integer = 0
        For Each k In multiPropKeys
            pkv.Add((k, al(i)))
            i = i + 1
        Next

        Return FindObject(pkv)

    End Function

    Public Function FindObject(ParamArray uniqueProps() As (String, Object)) As ObjectType

        ' Same empty check and overload routing as the ParamArray FindObjectID.
        If uniqueProps Is Nothing OrElse uniqueProps.Length = 0 Then Throw New ArgumentException("The 'uniqueProps' parameter cannot be null or empty.")

        Return FindObject(CType(uniqueProps, IEnumerable(Of (String, Object))))

    End Function

    Public Function FindObject(uniqueProps As IEnumerable(Of KeyValuePair(Of String, Object))) As ObjectType

        Return FindObject(uniqueProps.Select(Of (String, Object))(Function(__) (__.Key, __.Value)))

    End Function

    ''' <summary>
    ''' Drops one index of this store. A name starting with "RX:" in any case maps to
    ''' RxIndex_{Name}_{rest}, and any other name maps to Index_{Name}_{name}. Example: "rx:Email"
    ''' on store Person drops [RxIndex_Person_Email]. Closing brackets are doubled so the name stays
    ''' inside the bracket-quoted identifier, and IF EXISTS turns a missing index into a no-op.
    ''' </summary>
    Public Function RemoveIndex(ByVal indexName As String) As Boolean
        Dim rollback = False
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    If indexName.StartsWith("RX:", StringComparison.OrdinalIgnoreCase) Then
                        cm.CommandText = String.Format("DROP INDEX IF EXISTS [RxIndex_{0}_{1}];", Me.Name, indexName.Substring(3).Replace("]", "]]"))
                    Else
                        cm.CommandText = String.Format("DROP INDEX IF EXISTS [Index_{0}_{1}];", Me.Name, indexName.Replace("]", "]]"))
                    End If
                    ' The Return sits inside Try, so the Finally still commits before the value
                    ' reaches the caller.
                    Return (cm.ExecuteNonQuery <> 0)
                End Using
            Catch ex As Exception
                ' Setting rollback keeps the Finally from also committing the rolled-back
                ' transaction.
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Drops this store's StateIndex_{Name} in its own transaction, with the same
    ''' commit-unless-rolled-back pattern as RemoveIndex.
    ''' </summary>
    Public Function RemoveStateIndex() As Boolean
        Dim rollback = False
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.CommandText = String.Format("DROP INDEX IF EXISTS [StateIndex_{0}];", Me.Name)
                    Return (cm.ExecuteNonQuery <> 0)
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Asks SQLite once whether the table has a whenChanged column, matched without regard to case,
    ''' and caches the answer. Later reads return the cached value without querying.
    ''' </summary>
    Public ReadOnly Property HasWhenChangedMetaProperty As Boolean
        Get
            If Not _hasWhenChangedMetaProperty.HasValue Then
                Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
                    Dim rollback = False
                    Try
                        Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                            cm.Transaction = t
                            cm.CommandText = String.Format("select count(name) FROM {0}PRAGMA_table_info('{1}') where name = 'whenChanged' COLLATE nocase", If(IsTempStore, "temp.", ""), Me.Name)

                            _hasWhenChangedMetaProperty = CBool(cm.ExecuteScalar())
                        End Using
                    Catch ex As Exception
                        t.Rollback()
                        rollback = True
                        Throw
                    Finally
                        If Not rollback Then t.Commit()
                    End Try
                End Using
            End If
            Return _hasWhenChangedMetaProperty.Value
        End Get
    End Property

    ''' <summary>
    ''' Adds a WhenChanged column defaulting to 0, an update trigger, and optionally an index. If
    ''' the column already exists it only sets the cache and returns, and the Finally still commits.
    ''' </summary>
    Public Sub CreateWhenChangedMetaProperty(Optional indexed As Boolean = False)
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim rollback = False
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.CommandText = String.Format("select count(name) FROM {0}PRAGMA_table_info('{1}') where name = 'whenChanged' COLLATE nocase", If(IsTempStore, "temp.", ""), Me.Name)
                    If CBool(cm.ExecuteScalar()) Then
                        _hasWhenChangedMetaProperty = True
                        Return
                    End If
                    cm.CommandText = String.Format("ALTER TABLE {0}[{1}] ADD WhenChanged INT DEFAULT 0", If(IsTempStore, "temp.", ""), Me.Name)
                    If cm.ExecuteNonQuery() <> 0 Then
                        _hasWhenChangedMetaProperty = True
                        ' The trigger fires on updates that name whenChanged and rewrites that
                        ' row's value with DotNetUTC(), finding the row by rowid.
                        cm.CommandText = String.Format("CREATE TRIGGER {0}[TRGGR_{1}_whenChanged] UPDATE OF whenChanged on [{2}] BEGIN UPDATE [{3}] SET whenChanged = DotNetUTC() where rowid = old.rowid; END", If(IsTempStore, "temp.", ""), Me.Name, Me.Name, Me.Name)
                        cm.ExecuteNonQuery()

                        If indexed Then
                            ' TempRx or Rx is put before Index_, so for a non-temp store the index
                            ' is RxIndex_{Name}_whenChanged. That is the name
                            ' RemoveIndex("RX:whenChanged") drops.
                            cm.CommandText = String.Format("CREATE INDEX IF NOT EXISTS {0}[{1}Index_{2}_whenChanged] on [{3}](whenChanged)", If(IsTempStore, "temp.", ""), If(IsTempStore, "TempRx", "Rx"), Me.Name, Me.Name)
                            cm.ExecuteNonQuery()
                        End If
                    End If
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
    End Sub

    Public ReadOnly Property HasWhenCreatedMetaProperty As Boolean
        Get
            If Not _hasWhenCreatedMetaProperty.HasValue Then
                Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
                    Dim rollback = False
                    Try
                        Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                            cm.Transaction = t
                            cm.CommandText = String.Format("select count(name) FROM {0}PRAGMA_table_info('{1}') where name = 'whenCreated' COLLATE nocase", If(IsTempStore, "temp.", ""), Me.Name)

                            _hasWhenCreatedMetaProperty = CBool(cm.ExecuteScalar())
                        End Using
                    Catch ex As Exception
                        t.Rollback()
                        rollback = True
                        Throw
                    Finally
                        If Not rollback Then t.Commit()
                    End Try
                End Using
            End If
            Return _hasWhenCreatedMetaProperty.Value
        End Get
    End Property

    ''' <summary>
    ''' Counterpart of CreateWhenChangedMetaProperty for a WhenCreated column whose default is
    ''' DotNetUTC(). No trigger is created, and the optional index follows the same TempRx/Rx
    ''' naming.
    ''' </summary>
    Public Sub CreateWhenCreatedMetaProperty(Optional indexed As Boolean = False)
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim rollback = False
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.CommandText = String.Format("select count(name) FROM {0}PRAGMA_table_info('{1}') where name = 'whenCreated' COLLATE nocase", If(IsTempStore, "temp.", ""), Me.Name)
                    If CBool(cm.ExecuteScalar()) Then
                        _hasWhenCreatedMetaProperty = True
                        Return
                    End If
                    cm.CommandText = String.Format("ALTER TABLE {0}[{1}] ADD WhenCreated INT DEFAULT (DotNetUTC())", If(IsTempStore, "temp.", ""), Me.Name)
                    If cm.ExecuteNonQuery() <> 0 Then
                        _hasWhenCreatedMetaProperty = True
                        If indexed Then
                            cm.CommandText = String.Format("CREATE INDEX IF NOT EXISTS {0}[{1}Index_{2}_whenCreated] on [{3}](WhenCreated)", If(IsTempStore, "temp.", ""), If(IsTempStore, "TempRx", "Rx"), Me.Name, Me.Name)
                            cm.ExecuteNonQuery()
                        End If
                    End If
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Single-pair overloads split out the key and value and call the two-argument form.
    ''' </summary>
    Public ReadOnly Property WhenChanged(ByVal uniqueProp As KeyValuePair(Of String, Object)) As DateTime
        Get
            Return WhenChanged(uniqueProp.Key, uniqueProp.Value)
        End Get
    End Property

    Public ReadOnly Property WhenChanged(ByVal uniqueProp As (String, Object)) As DateTime
        Get
            Return WhenChanged(uniqueProp.Item1, uniqueProp.Item2)
        End Get
    End Property

    ''' <summary>
    ''' Pairs keys and values by position as FindObjectID does, then uses the pair-list form.
    ''' </summary>
    Public ReadOnly Property WhenChanged(ByVal multiPropKeys As IEnumerable(Of String), ByVal multipPropValues As IEnumerable) As DateTime
        Get
            Dim pkv As New List(Of (String, Object))
            Dim al As New ArrayList(multipPropValues)
            If System.Linq.Enumerable.Count(multiPropKeys) <> al.Count Then Throw New ArrayTypeMismatchException("The key and value parameters must have the same number of elements.")
            Dim i As Integer = 0
            For Each k In multiPropKeys
                pkv.Add((k, al(i)))
                i = i + 1
            Next

            Return WhenChanged(pkv)
        End Get
    End Property

    Public ReadOnly Property WhenChanged(ByVal ParamArray uniqueProps() As (String, Object)) As DateTime
        Get
            ' Same empty check and cast-based routing as the ParamArray FindObjectID, applied to
            ' WhenChanged.
            If uniqueProps Is Nothing OrElse uniqueProps.Length = 0 Then Throw New ArgumentException("The 'uniqueProps' parameter cannot be null or empty.")

            Return WhenChanged(CType(uniqueProps, IEnumerable(Of (String, Object))))
        End Get
    End Property

    Public ReadOnly Property WhenChanged(ByVal uniqueProps As IEnumerable(Of KeyValuePair(Of String, Object))) As DateTime
        Get
            Return WhenChanged(uniqueProps.Select(Of (String, Object))(Function(__) (__.Key, __.Value)))
        End Get
    End Property

    Public ReadOnly Property WhenCreated(ByVal uniqueProp As KeyValuePair(Of String, Object)) As DateTime
        Get
            Return WhenCreated(uniqueProp.Key, uniqueProp.Value)
        End Get
    End Property

    Public ReadOnly Property WhenCreated(ByVal uniqueProp As (String, Object)) As DateTime
        Get
            Return WhenCreated(uniqueProp.Item1, uniqueProp.Item2)
        End Get
    End Property

    ''' <summary>
    ''' Pairs keys and values by position as the WhenChanged overload does.
    ''' </summary>
    Public ReadOnly Property WhenCreated(ByVal multiPropKeys As IEnumerable(Of String), ByVal multipPropValues As IEnumerable) As DateTime
        Get
            Dim pkv As New List(Of (String, Object))
            Dim al As New ArrayList(multipPropValues)
            If System.Linq.Enumerable.Count(multiPropKeys) <> al.Count Then Throw New ArrayTypeMismatchException("The key and value parameters must have the same number of elements.")
            Dim i As Integer = 0
            For Each k In multiPropKeys
                pkv.Add((k, al(i)))
                i = i + 1
            Next

            Return WhenCreated(pkv)
        End Get
    End Property

    Public ReadOnly Property WhenCreated(ByVal ParamArray uniqueProps() As (String, Object)) As DateTime
        Get
            If uniqueProps Is Nothing OrElse uniqueProps.Length = 0 Then Throw New ArgumentException("The 'uniqueProps' parameter cannot be null or empty.")

            Return WhenCreated(CType(uniqueProps, IEnumerable(Of (String, Object))))
        End Get
    End Property

    Public ReadOnly Property WhenCreated(ByVal uniqueProps As IEnumerable(Of KeyValuePair(Of String, Object))) As DateTime
        Get
            Return WhenCreated(uniqueProps.Select(Of (String, Object))(Function(__) (__.Key, __.Value)))
        End Get
    End Property

    ''' <summary>
    ''' Called with each object and its new ID right after its row is inserted, while the
    ''' transaction is still open. In BulkInsert, a later failure in the same batch can therefore
    ''' roll back rows the callback has already seen.
    ''' </summary>
    Public Property ObjectIDMapper As ObjectIDMapperDelegate

    ''' <summary>
    ''' Non-generic access for IDataStore callers. The setter casts with CType, so a value that is
    ''' not an ObjectType throws InvalidCastException.
    ''' </summary>
    Private Property IDataStore_Item(ByVal identity As Long) As Object Implements IDataStore.Item
        Get
            Return Item(identity)
        End Get
        Set(value As Object)
            Item(identity) = CType(value, ObjectType)
        End Set
    End Property

    ''' <summary>
    ''' Issues IDs from the clock's tick count and keeps them strictly increasing per store through
    ''' the Static lastID. While the clock still shows the last issued tick it yields with Join(0),
    ''' then takes the later tick, or lastID + 1 if the clock reads earlier. Example: lastID 500 and
    ''' clock 500 waits until 501 and returns 501; if the clock then reads 480, the next ID is 502.
    ''' </summary>
    Private Function GetID() As Long
        Static lastID As Long
        While lastID = Now.Ticks
            Thread.CurrentThread.Join(0)
        End While
        Dim ticks = Now.Ticks
        lastID = If(ticks > lastID, ticks, lastID + 1)
        Return lastID
    End Function

#Region "Insert and BulkInsert"
    ''' <summary>
    ''' When True, BulkInsert saves the index SQL and drops the indexes before loading. It recreates
    ''' them in a Finally, so they come back even when the load throws.
    ''' </summary>
    Public Property DropAddIndexesOnBulkInsert As Boolean
    Public Sub BulkInsert(ByVal objs As IEnumerable(Of ObjectType), Optional ByVal ObjectState As Long = 0, Optional ByVal ReplaceOnUniqueConflict As Boolean = True)
        BulkInsert(objs, -1, -1, Nothing, ObjectState, ReplaceOnUniqueConflict)
    End Sub
    ''' <summary>
    ''' cancel is ByRef so the callback can stop BulkInsert after the current object.
    ''' </summary>
    Public Delegate Sub D_BulkInsertProgress(ByVal number As Integer, ByVal total As Integer, ByRef cancel As Boolean)
    Public Delegate Sub IterateProgressDelegate(ByVal current As Integer, ByVal total As Integer)
    Public Delegate Sub ObjectIDMapperDelegate(ByVal obj As ObjectType, ByVal id As Long)
    Public Sub BulkInsert(ByVal objs As IEnumerable(Of ObjectType), ByVal progressDelegate As D_BulkInsertProgress, Optional ByVal ObjectState As Long = 0, Optional ByVal ReplaceOnUniqueConflict As Boolean = True)
        BulkInsert(objs, -1, -1, progressDelegate, ObjectState, ReplaceOnUniqueConflict)
    End Sub

    Public Sub BulkInsert(ByVal objs As IEnumerable(Of ObjectType), ByVal skip As Integer, ByVal count As Integer, Optional ByVal ObjectState As Long = 0, Optional ByVal ReplaceOnUniqueConflict As Boolean = True)
        BulkInsert(objs, skip, count, Nothing, ObjectState, ReplaceOnUniqueConflict)
    End Sub

    ''' <summary>
    ''' Core bulk load; the other overloads pass -1 for skip and count, meaning skip none and take
    ''' all.
    ''' </summary>
    Public Sub BulkInsert(ByVal objs As IEnumerable(Of ObjectType), ByVal skip As Integer, ByVal count As Integer, ByVal progressDelegate As D_BulkInsertProgress, Optional ByVal ObjectState As Long = 0, Optional ByVal ReplaceOnUniqueConflict As Boolean = True)
        Dim rollback As Boolean = False
        Dim objCount As Integer = 0

        ' A negative count means the whole sequence, which is counted by enumerating objs.
        Dim totalObjCount As Integer = If(count < 0, objs.Count, count)
        Dim bulkInsertBatchSize = StorageGroup.BulkInsertBatchSize
        ' A batch size larger than the total shrinks to the total; otherwise a batch holds at
        ' least 100 objects. Example: 30 objects with a batch size of 500 give one batch of 30,
        ' and 1000 objects with a batch size of 50 give batches of 100.
        If bulkInsertBatchSize > totalObjCount Then
            bulkInsertBatchSize = CUInt(totalObjCount)
        Else
            bulkInsertBatchSize = CUInt(Math.Max(100, StorageGroup.BulkInsertBatchSize))
        End If
        Dim skipObjCount As Integer = If(skip < 0, 0, skip)
        ' The skip is subtracted from the count, so count marks a position in objs: skip 10 with
        ' count 50 inserts objects 11 to 50, forty in all.
        totalObjCount -= skipObjCount

        Dim sql As New Text.StringBuilder
        Dim params As New List(Of (Long, Byte()))
        Dim countImpl = 0
        Dim cancelTransaction As Boolean
        Dim indexSql As New List(Of String)
        If DropAddIndexesOnBulkInsert Then
            indexSql.AddRange(GetIndexsSql())
            Dim dropNames = GetIndexNames()

            For Each indexName In dropNames
                RemoveIndex(indexName)
            Next
        End If

        Try
            ' Each pass commits one batch in its own transaction, so an exception rolls back only
            ' the current batch and earlier batches stay committed.
            While objCount < totalObjCount
                Dim batchIDs As New List(Of Long)
                Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
                    Try
                        Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                            cm.Transaction = t
                            ' The parameters are created once per batch, and only their values
                            ' change per object.
                            cm.Parameters.Add(New SQLiteParameter("value", New Byte() {}))
                            cm.Parameters.Add(New SQLiteParameter("id", CLng(0)))
                            cm.Parameters.Add(New SQLiteParameter("state", CLng(0)))
                            ' Each batch re-enumerates objs from the start and skips past earlier
                            ' objects, so the source must yield the same items in the same order
                            ' every time.
                            For Each obj In objs.Skip(skipObjCount).Take(CInt(Math.Min(bulkInsertBatchSize, totalObjCount - objCount)))
                                objCount += 1
                                Dim id = GetID()
                                batchIDs.Add(id)

                                ' The cache entry is made before the row is written, and the Catch
                                ' below removes it again if the batch rolls back.
                                _objectCache(id) = obj
                                Dim buf = DataObject.FromObject(obj, SerializationOptions).ToBytes()
                                cm.Parameters("value").Value = buf
                                cm.Parameters("id").Value = id
                                cm.Parameters("state").Value = ObjectState

                                ' With insert or replace, a unique-index conflict replaces the
                                ' existing row instead of failing the batch.
                                cm.CommandText = String.Format("insert {0}into {1}[{2}] (ID, OBJ, State) values (@id, @value,@state)",
                                                               If(ReplaceOnUniqueConflict, "or replace ", ""), If(IsTempStore, "temp.", ""), Name)
                                cm.ExecuteNonQuery()

                                ObjectIDMapper?.Invoke(obj, id)

                                If progressDelegate Is Nothing Then
                                Else
                                    progressDelegate.Invoke(objCount, totalObjCount, cancelTransaction)
                                End If
                                ' Cancelling ends this batch, but what it already inserted is
                                ' still committed.
                                If cancelTransaction Then Exit For
                            Next
                        End Using
                    Catch ex As Exception
                        t.Rollback()
                        For Each batchID In batchIDs
                            _objectCache.Remove(batchID)
                        Next
                        rollback = True
                        Throw
                    Finally
                        If Not rollback Then t.Commit()
                    End Try
                End Using

                ' An empty batch means objs ran out before the count was reached.
                If batchIDs.Count = 0 Then Exit While
                ' The skip advances by the full batch size. That matches the objects taken except
                ' in a final short batch or a cancelled batch, and the loop ends after either.
                skipObjCount += bulkInsertBatchSize
                If cancelTransaction Then Exit While
            End While
        Finally
            If DropAddIndexesOnBulkInsert Then
                For Each s In indexSql
                    CreateIndexFromSql(s)
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Serializes the object and allocates its ID before opening the transaction. A plain insert is
    ''' used, so a unique-index conflict throws and nothing is cached.
    ''' </summary>
    Public Function Insert(ByVal obj As ObjectType, Optional ByVal ObjectState As Long = 0) As Long
        Dim r As Long
        Dim rollback As Boolean = False

        Dim d = DataObject.FromObject(obj, SerializationOptions)
        r = GetID()

        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.Parameters.Add(New SQLiteParameter("value", d.ToBytes()))
                    cm.Parameters.Add(New SQLiteParameter("id", CLng(r)))
                    cm.Parameters.Add(New SQLiteParameter("state", CLng(ObjectState)))
                    cm.CommandText = String.Format("insert into {0}[{1}] (ID, OBJ, State) values (@id, @value,@state)", If(IsTempStore, "temp.", ""), Name)
                    cm.ExecuteNonQuery()
                    ' The cache is updated only after the insert succeeds.
                    _objectCache(r) = obj

                    ObjectIDMapper?.Invoke(obj, r)
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                r = 0
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
        Return r
    End Function

    ''' <summary>
    ''' Turns a state operator into the SQL expression for the State column. Example: BitAndNot with
    ''' 4 yields "State &amp; ~4", which clears that bit, while SetValue yields just "4".
    ''' </summary>
    Private Function GetStateOperation(ByVal stateValue As Long, ByVal stateOperator As StateOperators) As String
        Select Case stateOperator
            Case StateOperators.SetValue
                Return stateValue.ToString
            Case StateOperators.Add
                Return "State + " & stateValue
            Case StateOperators.Subtract
                Return "State - " & stateValue
            Case StateOperators.Multiply
                Return "State * " & stateValue
            Case StateOperators.Divide
                Return "State / " & stateValue
            Case StateOperators.Modulus
                Return "State % " & stateValue
            Case StateOperators.BitOr
                Return "State | " & stateValue
            Case StateOperators.BitAnd
                Return "State & " & stateValue
            Case StateOperators.BitOrNot
                Return "State | ~" & stateValue
            Case StateOperators.BitAndNot
                Return "State & ~" & stateValue
        End Select
    End Function

    ''' <summary>
    ''' Updates the row whose key members match obj, or inserts a new one. Each key name must be a
    ''' member, and the names joined with "_" must be a known unique index: {"First","Last"} needs
    ''' "First_Last", otherwise InvalidConstraintException is thrown.
    ''' </summary>
    Public Function Upsert(ByVal multiKeyProps As IEnumerable(Of String), ByVal obj As ObjectType, Optional ByVal ObjectState As Long = -1,
                         Optional ByVal ObjectStateOperator As StateOperators = StateOperators.SetValue) As Long
        Dim r As Long
        Dim rollback As Boolean = False

        Dim s As New Text.StringBuilder
        For Each each_mkp In multiKeyProps
            ' Checks the name against ObjectType's members of any visibility, ignoring case; an
            ' unknown name throws KeyNotFoundException.
            Dim expressionMember = OT.Member(each_mkp, Fasterflect.Flags.InstanceAnyVisibility Or Fasterflect.Flags.IgnoreCase)
            If expressionMember Is Nothing Then Throw New KeyNotFoundException(String.Format("The object type '{0}' does not have a member named '{1}", OT.Name, each_mkp))

            s.Append("GetValue([obj], '" & each_mkp & "') = @" & each_mkp & " AND ")
        Next
        s.Length -= 5

        Dim index = String.Join("_", multiKeyProps)
        If Not _uniqueIndexNames.Contains(index) Then Throw New InvalidConstraintException(String.Format("No unique index exists for: {0}", index))

        Dim propKeyValues As New List(Of (String, Object))
        For Each key In multiKeyProps
            Dim propValue As Object
            ' A property wins over a field of the same name, and the value read becomes part of
            ' the lookup key.
            Dim keyProp = OT.Property(key, Fasterflect.Flags.InstanceAnyVisibility Or Fasterflect.Flags.IgnoreCase)
            Dim keyField = OT.Field(key, Fasterflect.Flags.InstanceAnyVisibility Or Fasterflect.Flags.IgnoreCase)
            If keyProp IsNot Nothing Then
                propValue = keyProp.GetValue(obj)
                propKeyValues.Add((key, propValue))
            ElseIf keyField IsNot Nothing Then
                propValue = keyField.GetValue(obj)
                propKeyValues.Add((key, propValue))
            Else
                Throw New ApplicationException(String.Format("There is no field or property named '{0}' for the object type '{1}'", key, OT.FullName))
            End If
        Next

        Try
            ' A non-zero ID means a match. The object is then written with Update, using batch
            ' size 20 and the given operator, and the call returns the ID, or 0 when Update
            ' returns 0.
            r = FindObjectID(propKeyValues)
            If r Then
                If Update({(r, obj)}, ObjectState, 20, ObjectStateOperator) Then
                    Return r
                Else
                    Return 0
                End If
            End If
        Catch ex As Exception
            rollback = True
            Throw
        End Try

        ' No match, so the object is inserted under a fresh ID. ObjectState is stored as given and
        ' ObjectStateOperator is not applied, so the default -1 becomes the new row's state.
        Dim d = DataObject.FromObject(obj, SerializationOptions)
        r = GetID()

        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.Parameters.Add(New SQLiteParameter("value", d.ToBytes()))
                    cm.Parameters.Add(New SQLiteParameter("id", CLng(r)))
                    cm.Parameters.Add(New SQLiteParameter("state", CLng(ObjectState)))
                    cm.CommandText = String.Format("insert or replace into {0}[{1}] (ID, OBJ, State) values (@id, @value,@state)", If(IsTempStore, "temp.", ""), Name)
                    cm.ExecuteNonQuery()
                    _objectCache(r) = obj

                    ObjectIDMapper?.Invoke(obj, r)
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                r = 0
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
        Return r
    End Function

    ''' <summary>
    ''' Single-key Upsert: the key name itself must be a unique index name. The key value is read
    ''' from obj by property first, then by field.
    ''' </summary>
    Public Function Upsert(ByVal uniqueKeyName As String, ByVal obj As ObjectType, Optional ByVal ObjectState As Long = -1,
                         Optional ByVal ObjectStateOperator As StateOperators = StateOperators.SetValue) As Long
        Dim r As Long
        Dim rollback As Boolean = False

        If Not _uniqueIndexNames.Contains(uniqueKeyName) Then Throw New InvalidConstraintException(String.Format("No unique index exists for: {0}", uniqueKeyName))

        Dim keyValue As Object
        Dim keyProp = OT.Property(uniqueKeyName, Fasterflect.Flags.InstanceAnyVisibility Or Fasterflect.Flags.IgnoreCase)
        Dim keyField = OT.Field(uniqueKeyName, Fasterflect.Flags.InstanceAnyVisibility Or Fasterflect.Flags.IgnoreCase)
        If keyProp IsNot Nothing Then
            keyValue = keyProp.GetValue(obj)
        ElseIf keyField IsNot Nothing Then
            keyValue = keyField.GetValue(obj)
        Else
            Throw New ApplicationException(String.Format("There is no field or property named '{0}' for the object type '{1}'", uniqueKeyName, OT.FullName))
        End If

        Try
            r = FindObjectID(uniqueKeyName, keyValue)
            If r Then
                If Update({(r, obj)}, ObjectState, 20, ObjectStateOperator) Then
                    Return r
                Else
                    Return 0
                End If
            End If
        Catch ex As Exception
            rollback = True
            Throw
        End Try

        Dim d = DataObject.FromObject(obj, SerializationOptions)
        r = GetID()

        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.Parameters.Add(New SQLiteParameter("value", d.ToBytes()))
                    cm.Parameters.Add(New SQLiteParameter("id", CLng(r)))
                    cm.Parameters.Add(New SQLiteParameter("state", CLng(ObjectState)))
                    cm.CommandText = String.Format("insert or replace into {0}[{1}] (ID, OBJ, State) values (@id, @value,@state)", If(IsTempStore, "temp.", ""), Name)
                    cm.ExecuteNonQuery()
                    _objectCache(r) = obj

                    ObjectIDMapper?.Invoke(obj, r)
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                r = 0
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using
        Return r
    End Function

#End Region

    ''' <summary>
    ''' Deletes every row and returns the count ExecuteNonQuery reports. The cache is cleared before
    ''' the delete runs, so it ends empty even if the delete is rolled back.
    ''' </summary>
    Public Function RemoveAll() As Long
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim rollback As Boolean = False
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.CommandText = String.Format("delete from {0}[{1}] ", If(IsTempStore, "temp.", ""), Name)
                    _objectCache.Clear()

                    Return cm.ExecuteNonQuery
                End Using
            Catch ex As Exception
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns True whenever no exception occurs, whether or not a row with that ID existed.
    ''' </summary>
    Public Function Remove(ByVal id As Long) As Boolean
        Using t = StorageGroup.CN.BeginTransaction(IsolationLevel.ReadCommitted)
            Dim rollback As Boolean = False
            Try
                Using cm As SQLiteCommand = StorageGroup.CN.CreateCommand
                    cm.Transaction = t
                    cm.Parameters.Add(New SQLiteParameter("id", id))

                    cm.CommandText = String.Format("delete from {0}[{1}] where ID = @id", If(IsTempStore, "temp.", ""), Name)
                    cm.ExecuteNonQuery()
                    _objectCache.Remove(id)
                End Using
                Return True
            Catch ex As Exception
                t.Rollback()
                rollback = True
                Throw
            Finally
                If Not rollback Then t.Commit()
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Forwards to the typed method and repackages its tuple with Object in place of ObjectType;
    ''' the other IDataStore_ members follow the same pattern.
    ''' </summary>
    Private Function IDataStore_First(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As (Long, Object, Long) Implements IDataStore.First
        Dim t = First(ObjectState, BitMask)
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    Public Function IDataStore_Insert(obj As Object, Optional ObjectState As Long = 0) As Long Implements IDataStore.Insert
        Return Insert(CType(obj, ObjectType), ObjectState)
    End Function

    Private Function IDataStore_ItemAtIndex(zeroBasedIndex As Integer) As (Long, Object, Long) Implements IDataStore.ItemAtIndex
        Dim t = ItemAtIndex(zeroBasedIndex)
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    Private Function IDataStore_Last() As (Long, Object, Long) Implements IDataStore.Last
        Dim t = Last()
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    Private Function IDataStore_Last(ObjectState As Long, Optional BitMask As Boolean = False) As (Long, Object, Long) Implements IDataStore.Last
        Dim t = Last(ObjectState, BitMask)
        Return (t.Item1, t.Item2, t.Item3)
    End Function

    ''' <summary>
    ''' Each item is cast to ObjectType lazily inside Select, so a wrong type throws
    ''' InvalidCastException while Update enumerates the items.
    ''' </summary>
    Public Function IDataStore_Update(items As IEnumerable(Of (Long, Object)), Optional ObjectState As Long = -1, Optional batchUpdateSize As Byte = 20, Optional ObjectStateOperator As StateOperators = StateOperators.SetValue) As Long Implements IDataStore.Update
        Return Update(items.Select(Of (Long, ObjectType))(Function(__) (__.Item1, CType(__.Item2, ObjectType))), ObjectState, batchUpdateSize, ObjectStateOperator)
    End Function

    ''' <summary>
    ''' Iterator: nothing runs until the caller enumerates, and each tuple is passed on as it is
    ''' produced.
    ''' </summary>
    Private Iterator Function IDataStore_ItemRangeByIndex(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer) As IEnumerable(Of (Long, Object, Long)) Implements IDataStore.ItemRangeByIndex
        For Each t In ItemRangeByIndex(zeroBasedStartIndex, returnCount)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function

    Private Iterator Function IDataStore_IterateWithMetaDates(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, Object, Long, Date, Date)) Implements IDataStore.IterateWithMetaDates
        For Each t In IterateWithMetaDates(ObjectState, BitMask)
            Yield (t.Item1, t.Item2, t.Item3, t.Item4, t.Item5)
        Next
    End Function

    Private Iterator Function IDataStore_ItemRangeByIndexWithMetaDates(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer) As IEnumerable(Of (Long, Object, Long, Date, Date)) Implements IDataStore.ItemRangeByIndexWithMetaDates
        For Each t In ItemRangeByIndexWithMetaDates(zeroBasedStartIndex, returnCount)
            Yield (t.Item1, t.Item2, t.Item3, t.Item4, t.Item5)
        Next
    End Function

    Private Iterator Function IDataStore_Iterate(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, Object, Long)) Implements IDataStore.Iterate
        For Each t In Iterate(ObjectState, BitMask)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function

    ''' <summary>
    ''' Converts each value from the non-generic IterateProp with CType. A value that cannot become
    ''' PropType throws during iteration, not when the method is called.
    ''' </summary>
    Public Iterator Function IterateProp(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, PropType)) Implements IDataStore.IterateProp
        For Each t In IterateProp(propName, ObjectState, BitMask)
            Yield (t.Item1, CType(t.Item2, PropType))
        Next
    End Function

    Public Iterator Function IteratePropDistinctWithCounts(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (PropType, Integer)) Implements IDataStore.IteratePropDistinctWithCounts
        For Each t In IteratePropDistinctWithCounts(propName, ObjectState, BitMask)
            Yield (CType(t.Item1, PropType), t.Item2)
        Next
    End Function

    Public Iterator Function IteratePropDistinct(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of PropType) Implements IDataStore.IteratePropDistinct
        For Each value In IteratePropDistinct(propName, ObjectState, BitMask)
            Yield CType(value, PropType)
        Next
    End Function

    ''' <summary>
    ''' Keeps only the object, the second element of each tuple.
    ''' </summary>
    Public Iterator Function IterateObjects(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False, Optional ByVal ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of ObjectType)
        For Each t In Iterate(ObjectState, BitMask, ProgressDelegate)
            Yield t.Item2
        Next
    End Function

    Public Iterator Function Iterate(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False, Optional ByVal ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of (Long, ObjectType, Long))
        ' Drops the two dates from IterateWithMetaDates, so both Iterate overloads share its query
        ' path.
        For Each t In IterateWithMetaDates(ObjectState, BitMask, ProgressDelegate)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function

    Public Iterator Function IterateObjects(ByVal where As Condition(Of ObjectType).__.EndCondition, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False, Optional ByVal ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of ObjectType)
        For Each t In Iterate(where, ObjectState, BitMask, ProgressDelegate)
            Yield t.Item2
        Next
    End Function

    Public Iterator Function Iterate(ByVal where As Condition(Of ObjectType).__.EndCondition, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False, Optional ByVal ProgressDelegate As (Integer, IterateProgressDelegate) = Nothing) As IEnumerable(Of (Long, ObjectType, Long))
        For Each t In IterateWithMetaDates(where, ObjectState, BitMask, ProgressDelegate)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function

    Public Iterator Function ItemRangeByIndex(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer) As IEnumerable(Of (Long, ObjectType, Long))
        ' Drops the two dates from ItemRangeByIndexWithMetaDates.
        For Each t In ItemRangeByIndexWithMetaDates(zeroBasedStartIndex, returnCount)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function

    Public Iterator Function ItemRangeByIndex(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer, ByVal where As Condition(Of ObjectType).__.EndCondition) As IEnumerable(Of (Long, ObjectType, Long))
        For Each t In ItemRangeByIndexWithMetaDates(zeroBasedStartIndex, returnCount, where)
            Yield (t.Item1, t.Item2, t.Item3)
        Next
    End Function
End Class
