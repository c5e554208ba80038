''' <summary>
''' For use in factories and anything else use of DataStore(Of ObjectType) in an otherwise non-Generic fashion is desired.
''' </summary>
Public Interface IDataStore
    ''' <summary>
    ''' The element type held by the store; DataStore returns GetType(ObjectType).
    ''' </summary>
    ReadOnly Property DataType As Type
    ReadOnly Property StorageGroup As StorageGroup
    ''' <summary>
    ''' Untyped read and write by identity. DataStore's setter casts to its element type, so a value
    ''' of another type throws InvalidCastException.
    ''' </summary>
    Property Item(ByVal identity As Long) As Object

    ''' <summary>
    ''' Non-generic counterparts of the typed DataStore methods, returning the object typed as
    ''' Object.
    ''' </summary>
    Function First(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As (Long, Object, Long)
    Function IterateWithMetaDates(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, Object, Long, Date, Date))
    Function ItemAtIndex(ByVal zeroBasedIndex As Integer) As (Long, Object, Long)
    Function ItemRangeByIndex(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer) As IEnumerable(Of (Long, Object, Long))
    Function ItemRangeByIndexWithMetaDates(ByVal zeroBasedStartIndex As Integer, ByVal returnCount As Integer) As IEnumerable(Of (Long, Object, Long, Date, Date))
    Function Iterate(Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, Object, Long))
    ''' <summary>
    ''' The generic overloads convert each value from the matching non-generic overload with CType,
    ''' so a failed conversion surfaces while enumerating.
    ''' </summary>
    Function IterateProp(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, PropType))
    Function IterateProp(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Long, Object))
    Function IteratePropDistinctWithCounts(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (PropType, Integer))
    Function IteratePropDistinctWithCounts(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of (Object, Integer))
    Function IteratePropDistinct(Of PropType)(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of PropType)
    Function IteratePropDistinct(ByVal propName As String, Optional ByVal ObjectState As Long? = Nothing, Optional ByVal BitMask As Boolean = False) As IEnumerable(Of Object)
    Function Last() As (Long, Object, Long)
    Function Last(ByVal ObjectState As Long, Optional BitMask As Boolean = False) As (Long, Object, Long)
    ''' <summary>
    ''' Returns the clock-based ID that DataStore assigned to the new row.
    ''' </summary>
    Function Insert(ByVal obj As Object, Optional ByVal ObjectState As Long = 0) As Long
    ''' <summary>
    ''' Defaults are ObjectState -1, batch size 20 and SetValue. DataStore's Upsert calls Update
    ''' with the same batch size of 20.
    ''' </summary>
    Function Update(ByVal items As IEnumerable(Of (Long, Object)), Optional ObjectState As Long = -1, Optional batchUpdateSize As Byte = 20, Optional ByVal ObjectStateOperator As StateOperators = StateOperators.SetValue) As Long
End Interface
