Imports Microsoft.Win32
Imports System.IO

Friend Module Extensions

    Public Function KeyName(rk As RegistryKey) As String
        ' Returns the last segment of the full key path. For example,
        ' HKEY_CURRENT_USER\Software\A\B gives B.
        Return Path.GetFileName(rk.Name)
    End Function

End Module
