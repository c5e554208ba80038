' Help > About dialog: the program's name and version from the assembly.
Public Class AboutBox1
    Inherits Form

    ''' <summary>
    ''' Builds the whole dialog in code, with the label above and the OK button at the bottom right.
    ''' </summary>
    Public Sub New()
        Text = "About " & My.Application.Info.AssemblyName
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(360, 140)
        ' Because DialogResult is OK, a click closes the modal dialog without any Click handler.
        Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(270, 105)}
        Controls.Add(New Label With {.AutoSize = False, .Location = New Point(12, 12), .Size = New Size(336, 85),
            .Text = My.Application.Info.AssemblyName & vbCrLf & "Version " & My.Application.Info.Version.ToString})
        Controls.Add(ok)
        ' AcceptButton lets Enter close the dialog with the same OK result.
        AcceptButton = ok
    End Sub
End Class
