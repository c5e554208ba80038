''' <summary>
''' Integer codes for script execution policies; Default and Restricted share the value 3.
''' </summary>
Public Enum ExecutionPolicy As Integer
    Bypass = &H04
    Unrestricted = &H00
    RemoteSigned = &H01
    AllSigned = &H02
    [Default] = &H03
    Restricted = &H03
    Undefined = &H05
End Enum
