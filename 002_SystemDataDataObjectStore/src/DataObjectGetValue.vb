Imports System.Data.SQLite

''' <summary>
''' SQL GetValue(data, name): the first argument is a serialized DataObject blob, the second the
''' property name to read.
''' </summary>
<SQLiteFunction(Name:="GetValue", Arguments:=2, FuncType:=FunctionType.Scalar)>
Friend Class DataObjectGetValue
    Inherits SQLiteFunctionEx
    Public Overrides Function Invoke(args() As Object) As Object
        ' A NULL object column yields NULL.
        If args(0) Is Nothing Then
            Return Nothing
        ElseIf String.IsNullOrEmpty(args(1)) Then
            Return New SQLiteException(-1, "No property name was provided in the second parameter.")
        ElseIf args(0) IsNot Nothing AndAlso TypeOf args(0) Is Byte() Then
            Dim DO_Data As DataObject = DataObject.FromBytes(args(0), True)
            Dim o = DO_Data(args(1))
            ' Values are converted into types SQLite can store and compare: Date as Int64 ticks,
            ' Guid as hyphenated text (the form GuidOperator binds), Version as text, Boolean as 1 or 0.
            If TypeOf o Is Date Then
                Return CDate(o).Ticks
            ElseIf TypeOf o Is Guid Then
                Return CType(o, Guid).ToString("d")
            ElseIf TypeOf o Is Version Then
                Return CType(o, Version).ToString
            ElseIf TypeOf o Is Boolean Then
                Return If(CBool(o), 1, 0)
            Else
                Return o
            End If
        Else
            ' A first argument that is not a blob yields NULL.
            Return Nothing
        End If
    End Function
End Class
