Option Infer On


#Region "Enumerators"

''' <summary>
''' Information, the first member, has the underlying value zero.
''' </summary>
Public Enum LogEntryType
    'Defines the type of log entry to write
    Information
    Warning
    [Error]
    Debug
End Enum

#End Region
