// Stand-in for the MS Chart control (System.Windows.Forms.DataVisualization; Mono's copy throws NotImplementedException): a control that draws each series' points as a line.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>
    /// Stands in for the MS Chart control. Each paint scales every series' Y values against the
    /// largest one, or 1 if all are smaller, and draws them as a line or curve, with optional
    /// circle markers. A series added to Series links its points to the chart, so DataBindXY
    /// repaints it.
    /// </summary>
    public enum AreaAlignmentOrientations { Horizontal = 2 }
    public enum LightStyle { Realistic = 2 }
    public enum ChartColorPalette { Bright = 1 }
    public enum SeriesChartType { Spline = 4 }
    public enum MarkerStyle { Circle = 2 }
    public enum ChartValueType { DateTime = 8 }

    public class ChartArea3DStyle { public LightStyle LightStyle { get; set; } }

    public class ChartArea
    {
        public string Name { get; set; }
        public AreaAlignmentOrientations AlignmentOrientation { get; set; }
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();
    }

    public class DataPoint
    {
        public DataPoint(object x, double y) { XValue = x; YValue = y; }
        public object XValue { get; }
        public double YValue { get; }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        internal Chart Owner;
        public void DataBindXY(IEnumerable xValue, params IEnumerable[] yValues)
        {
            Clear();
            var xs = xValue.Cast<object>().ToList();
            var ys = yValues[0].Cast<object>().Select(Convert.ToDouble).ToList();
            for (var i = 0; i < Math.Min(xs.Count, ys.Count); i++) Add(new DataPoint(xs[i], ys[i]));
            Owner?.Invalidate();
        }
    }

    public class Series
    {
        public string Name { get; set; }
        public string ChartArea { get; set; }
        public SeriesChartType ChartType { get; set; }
        public Color BorderColor { get; set; }
        public int BorderWidth { get; set; } = 1;
        public Color LabelBackColor { get; set; }
        public int MarkerSize { get; set; } = 5;
        public MarkerStyle MarkerStyle { get; set; }
        public string ToolTip { get; set; }
        public ChartValueType XValueType { get; set; }
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    public class SeriesCollection : Collection<Series>
    {
        internal Chart Owner;
        public Series this[string name] => this.First(s => s.Name == name);
        protected override void InsertItem(int index, Series item) { item.Points.Owner = Owner; base.InsertItem(index, item); }
    }

    public class Chart : Control, ISupportInitialize
    {
        public Chart()
        {
            Series = new SeriesCollection { Owner = this };
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.ResizeRedraw, true);
        }

        public Collection<ChartArea> ChartAreas { get; } = new Collection<ChartArea>();
        public SeriesCollection Series { get; }
        public ChartColorPalette Palette { get; set; }
        public int BorderlineWidth { get; set; }
        public void BeginInit() { }
        public void EndInit() { }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            var r = Rectangle.Inflate(ClientRectangle, -Padding.Left - 4, -Padding.Top - 4);
            e.Graphics.DrawRectangle(Pens.Gray, r);
            var all = Series.SelectMany(s => s.Points).Select(p => p.YValue).ToList();
            if (all.Count == 0 || r.Width < 2 || r.Height < 2) return;
            double max = Math.Max(1, all.Max());
            e.Graphics.DrawString(max.ToString("N0"), Font, Brushes.Gray, r.Left + 2, r.Top + 2);
            foreach (var s in Series)
            {
                // XValue is ignored and points are spread evenly by index, whereas the MS Chart
                // control places them by their X values.
                var pts = s.Points.Select((p, i) => new PointF(r.Left + (s.Points.Count == 1 ? 0 : i * (float)r.Width / (s.Points.Count - 1)), r.Bottom - (float)(p.YValue / max * r.Height))).ToArray();
                using (var pen = new Pen(s.BorderColor.IsEmpty ? Color.SteelBlue : s.BorderColor, s.BorderWidth))
                    if (pts.Length > 1) { if (s.ChartType == SeriesChartType.Spline) e.Graphics.DrawCurve(pen, pts); else e.Graphics.DrawLines(pen, pts); }
                if (s.MarkerStyle == MarkerStyle.Circle)
                    foreach (var p in pts) e.Graphics.FillEllipse(Brushes.DarkGreen, p.X - s.MarkerSize / 2f, p.Y - s.MarkerSize / 2f, s.MarkerSize, s.MarkerSize);
            }
        }
    }
}
