' Gives SQL a no-argument function returning current UTC time as Int64 ticks, like GetValue dates.
Imports System.Data.SQLite

<SQLiteFunction(Name:="DotNetUTC", Arguments:=0, FuncType:=FunctionType.Scalar)>
Friend Class DotNetUTC
    Inherits SQLiteFunctionEx
    Public Overrides Function Invoke(args() As Object) As Object
        Return Date.UtcNow.Ticks
    End Function
End Class
