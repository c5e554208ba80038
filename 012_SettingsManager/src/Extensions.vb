' Registry key helpers. CopySubTree rebuilds a whole key tree under a new name, which is how
' CustomSettings renames a container.
Imports Microsoft.Win32
Imports System.IO

Friend Module Extensions

    Public Function KeyName(rk As RegistryKey) As String
        ' Returns the text after the last backslash of the full key path, e.g.
        ' HKEY_CURRENT_USER\Software\A gives A.
        Return Path.GetFileName(rk.Name)
    End Function

    ' Copies the key with its values and subkeys, depth-first, to newName under parent.
    <Runtime.CompilerServices.Extension>
    Public Function CopySubTree(rk As RegistryKey, parent As RegistryKey, newName As String) As RegistryKey
        Dim copy = parent.CreateSubKey(newName)
        For Each name In rk.GetValueNames
            ' Reading raw unexpanded strings and passing the original value kind keeps each
            ' value's type intact.
            copy.SetValue(name, rk.GetValue(name, Nothing, RegistryValueOptions.DoNotExpandEnvironmentNames), rk.GetValueKind(name))
        Next
        For Each child In rk.GetSubKeyNames
            Using src = rk.OpenSubKey(child)
                src.CopySubTree(copy, child).Close()
            End Using
        Next
        Return copy
    End Function

End Module
