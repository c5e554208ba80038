' ExtensionsAndUtils: string helpers for building PowerShell script text.
Imports System.Runtime.CompilerServices

Namespace ExtensionsAndUtils
    Public Module StringExtensions
        <Extension>
        Public Function EscapePSSingleQuotes(value As String) As String
            Return If(value, "").Replace("'", "''")
        End Function
    End Module
End Namespace
