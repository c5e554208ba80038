' Writes a debug message only when the process runs interactively.
Imports System.Management.Automation

Module Test
    Public Sub TestMethod()
        ' False for Windows services and other processes without a user interface.
        If Environment.UserInteractive Then
            Debug.WriteLine("Yep, its interactive!")
        End If
    End Sub
End Module
