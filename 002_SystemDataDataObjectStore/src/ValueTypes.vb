' Type tags of DataObject's binary format; an array sets the DataObject.ArrayType bit, and a string array is ArrayType alone.
Friend Enum ValueTypes As Byte
    [String] = 0
    NULL
    [Boolean]
    [Byte]
    [SByte]
    Int16
    UInt16
    Int32
    UInt32
    Int64
    UInt64
    [Single]
    [Double]
    [Decimal]
    [Date]
    Guid
    [Char]
    Version
    BLOB
    StringBuilder
    SecureString
    SerialString
    CustomString
    CustomBlob
    List
    RefPointer
End Enum
