' WinGridKeyboardSearchHelper: typing in the grid selects the first visible row with a cell that starts with the typed text.
Imports Infragistics.Win.UltraWinGrid

Public Class WinGridKeyboardSearchHelper
    Implements IDisposable
    Private WithEvents _grid As UltraGrid
    ''' <summary>
    ''' _typed holds the search prefix built from recent keys, and _last holds the time of the
    ''' previous key.
    ''' </summary>
    Private _typed As String = ""
    Private _last As Date

    Public Sub New(grid As UltraGrid)
        _grid = grid
    End Sub

    Private Sub _grid_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _grid.KeyPress
        If Char.IsControl(e.KeyChar) Then Return
        ' A pause of more than one second starts a new prefix. Typing "a" then "b" quickly
        ' searches "ab", while typing them slowly searches "b".
        If (Now - _last).TotalSeconds > 1 Then _typed = ""
        _last = Now
        _typed &= e.KeyChar
        ' Rows are scanned in grid order and the first match wins. Cells are compared through
        ' ToString, and empty cells are skipped.
        For Each row As UltraGridRow In _grid.Rows
            If row.Hidden Then Continue For
            For Each cell As UltraGridCell In row.Cells
                If cell.Value IsNot Nothing AndAlso cell.Value.ToString.StartsWith(_typed, StringComparison.CurrentCultureIgnoreCase) Then
                    _grid.Selected.Rows.Clear()
                    row.Selected = True
                    e.Handled = True
                    Return
                End If
            Next
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Setting a WithEvents field to Nothing also unhooks the KeyPress handler.
        _grid = Nothing
    End Sub
End Class
