' How DataStore.Update and Upsert combine a given ObjectState with the stored State.
Public Enum StateOperators
    SetValue
    Add
    Subtract
    Multiply
    Divide
    Modulus
    BitOr
    BitAnd
    BitOrNot
    BitAndNot
End Enum
