' SolutionSettingsManager.CtlMessagePerSec: a small rolling chart of the last rates set through SetPoint.
Imports Infragistics.UltraChart.Shared.Styles

Namespace SolutionSettingsManager
    Public Class CtlMessagePerSec
        Inherits UserControl
        Private ReadOnly _points As New List(Of ULong)
        Public Property ShowToolBar As Boolean
        Public Property PerfCounterInterval As Integer
        Public Property ChartName As String
        Public Property ChartType As ChartType
        Public Property TotalPointsToDisplay As Integer = 20

        Public Sub New()
            DoubleBuffered = True
        End Sub

        ''' <summary>
        ''' Reading gives the newest value, or 0 before any is set. Each set appends, keeps at most
        ''' TotalPointsToDisplay values (never fewer than two) and repaints; with the default 20,
        ''' the 21st set drops the oldest.
        ''' </summary>
        Public Property SetPoint As ULong
            Get
                Return If(_points.Count = 0, 0UL, _points.Last)
            End Get
            Set(value As ULong)
                _points.Add(value)
                If _points.Count > Math.Max(TotalPointsToDisplay, 2) Then _points.RemoveAt(0)
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            e.Graphics.DrawString(ChartName & "  " & SetPoint.ToString("N0"), Font, Brushes.Black, 2, 2)
            If _points.Count < 2 Then Return
            ' Scales so the largest value reaches the top of the area below the 20-pixel label
            ' band. At height 120, h is 100, so values 5 and 10 land at y 68 and 18. The floor of
            ' 1 avoids dividing by zero when every value is 0.
            Dim max = Math.Max(1UL, _points.Max)
            Dim w = (ClientSize.Width - 4) / (_points.Count - 1), h = ClientSize.Height - 20
            Dim pts = _points.Select(Function(p, i) New PointF(2 + i * CSng(w), ClientSize.Height - 2 - CSng(p / max * h))).ToArray
            If ChartType = ChartType.ScatterChart Then
                For Each p In pts : e.Graphics.FillEllipse(Brushes.SteelBlue, p.X - 2, p.Y - 2, 4, 4) : Next
            Else
                ' Any ChartType other than scatter draws a connected line.
                e.Graphics.DrawLines(Pens.SteelBlue, pts)
            End If
        End Sub
    End Class
End Namespace
