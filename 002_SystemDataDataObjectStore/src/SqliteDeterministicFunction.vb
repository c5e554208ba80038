' Names of the SQL functions ConnectionManager registers as deterministic.
Friend Class SqliteDeterministicFunction
    Public ReadOnly Property FunctionNames As New List(Of String)
    Public Property Enabled As Boolean
End Class
