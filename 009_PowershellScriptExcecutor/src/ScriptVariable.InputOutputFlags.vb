' Rest of ScriptVariable: the input/output flags the migration engine filters on.
Partial Public Class ScriptVariable
    ' Variables the script sets for the caller to read back are its Boolean flags (cancelMigration, skipItem ...), not the is* inputs.
    Public ReadOnly Property CanSet As Boolean
        Get
            Return String.Equals(VariableType, "System.Boolean", StringComparison.OrdinalIgnoreCase) AndAlso Not If(Name, "").StartsWith("is", StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    Public ReadOnly Property Required As Boolean
        Get
            Return Not CanSet
        End Get
    End Property

    Public ReadOnly Property IsUDefined As Boolean
        Get
            Return CanSet
        End Get
    End Property
End Class
