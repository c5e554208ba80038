Imports System.Linq

' Answers the message boxes a handler opens, as a user would, by clicking the named button.
' A WinForms timer ticks inside the message box's own modal loop. Seen holds each box's caption and text.
Public Class DialogAnswerer
    Implements IDisposable
    Private ReadOnly _timer As New Timer With {.Interval = 100}
    Public ReadOnly Seen As New List(Of String)

    Public Sub New(button As String)
        AddHandler _timer.Tick, Sub()
                                    For Each f In Application.OpenForms.Cast(Of Form).ToArray
                                        If Not f.Modal OrElse Not f.Visible Then Continue For
                                        Dim b = AllControls(f).OfType(Of Button).FirstOrDefault(Function(c) c.Text.Replace("&", "") = button)
                                        If b Is Nothing Then Continue For
                                        Seen.Add(f.Text & ": " & If(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f), String.Join(" ", AllControls(f).Where(Function(c) Not TypeOf c Is Button).Select(Function(c) c.Text))))
                                        b.PerformClick()
                                    Next
                                End Sub
        _timer.Start()
    End Sub

    Private Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(AllControls(x)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
