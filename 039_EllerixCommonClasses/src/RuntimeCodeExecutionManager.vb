' RuntimeCodeExecutionManager: designer component holding source code and the assembly settings it is built with.
Imports System.ComponentModel

Public Class RuntimeCodeExecutionManager
    Inherits Component
    Public Sub New(container As IContainer)
        container.Add(Me)
    End Sub
    Public Property AssemblyFileNameAndPath As String
    Public Property AssemblyInfo As String
    Public Property CreateAssemblyFile As Boolean
    Public Property [Imports] As String
    Public Property References As String
    Public Property SourceCode As String
End Class
