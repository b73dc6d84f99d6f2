// Stand-in for System.Windows.Forms.DataVisualization.Charting (not available on Mono): the chart
// areas, axes, series, points, titles and legends that the code sets. They only hold their values;
// Chart paints them.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Drawing;

namespace System.Windows.Forms.DataVisualization.Charting
{
    /// <summary>A list whose items are found by index or by name.</summary>
    public class NamedCollection<T> : Collection<T> where T : class, INamed
    {
        internal Chart Owner;
        public T this[string name]
        {
            get
            {
                T item = FindByName(name);
                if (item == null) throw new ArgumentException("No element named '" + name + "'.");
                return item;
            }
        }
        public T FindByName(string name)
        {
            foreach (T item in this) if (item.Name == name) return item;
            return null;
        }
        public int IndexOf(string name)
        {
            for (int i = 0; i < Count; i++) if (this[i].Name == name) return i;
            return -1;
        }
        protected override void InsertItem(int index, T item)
        {
            // An empty name becomes the type name plus Count + 1, so a third series added without
            // a name becomes "Series3". This stub does not check that name, or a given one,
            // against names already in the list, so duplicates are kept. The real collection picks
            // an unused name and throws ArgumentException on a duplicate.
            if (string.IsNullOrEmpty(item.Name)) item.Name = typeof(T).Name + (Count + 1);
            base.InsertItem(index, item);
            Owner?.Invalidate();
        }
        protected override void RemoveItem(int index) { base.RemoveItem(index); Owner?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); Owner?.Invalidate(); }
    }

    public interface INamed { string Name { get; set; } }

    public class ChartAreaCollection : NamedCollection<ChartArea>
    {
        public ChartArea Add(string name) { var a = new ChartArea(name); Add(a); return a; }
        protected override void InsertItem(int index, ChartArea item) { item.Chart = Owner; base.InsertItem(index, item); }
    }
    public class SeriesCollection : NamedCollection<Series>
    {
        public Series Add(string name) { var s = new Series(name); Add(s); return s; }
        protected override void InsertItem(int index, Series item) { item.Chart = Owner; base.InsertItem(index, item); }
    }
    public class TitleCollection : NamedCollection<Title>
    {
        public Title Add(string text) { var t = new Title(text); Add(t); return t; }
    }
    public class AnnotationCollection : NamedCollection<Annotation> { }

    /// <summary>A line drawn over a chart area at an anchor value of its axes.</summary>
    public class Annotation : INamed
    {
        public string Name { get; set; }
        public bool Visible { get; set; } = true;
        public double AnchorX { get; set; } = double.NaN;
        public double AnchorY { get; set; } = double.NaN;
        public string ClipToChartArea { get; set; } = "NotSet";
        public string YAxisName { get; set; } = "";
        public Color LineColor { get; set; } = Color.Black;
        public int LineWidth { get; set; } = 1;
        public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid;
    }
    public class LineAnnotation : Annotation { public bool IsInfinitive { get; set; } }
    public class HorizontalLineAnnotation : LineAnnotation { }
    public class VerticalLineAnnotation : LineAnnotation { }

    public class LegendCollection : NamedCollection<Legend>
    {
        public Legend Add(string name) { var l = new Legend(name); Add(l); return l; }
    }

    /// <summary>A position in percent of the chart's size; Auto leaves it to the layout.</summary>
    public class ElementPosition
    {
        private float x, y, width, height;
        public bool Auto { get; set; } = true;
        public float X { get => x; set { x = value; Auto = false; } }
        public float Y { get => y; set { y = value; Auto = false; } }
        public float Width { get => width; set { width = value; Auto = false; } }
        public float Height { get => height; set { height = value; Auto = false; } }
        public float Right => x + width;
        public float Bottom => y + height;
    }

    public class ChartArea : INamed
    {
        internal Chart Chart;
        public ChartArea() { AxisX = new Axis(this, AxisName.X); AxisY = new Axis(this, AxisName.Y); AxisX2 = new Axis(this, AxisName.X2); AxisY2 = new Axis(this, AxisName.Y2); AxisY.IsStartedFromZero = true; AxisY2.IsStartedFromZero = true; }
        public ChartArea(string name) : this() { Name = name; }
        public string Name { get; set; }
        public Axis AxisX { get; }
        public Axis AxisY { get; }
        public Axis AxisX2 { get; }
        public Axis AxisY2 { get; }
        public Axis[] Axes => new[] { AxisX, AxisY, AxisX2, AxisY2 };
        public Color BackColor { get; set; } = Color.White;
        public Color BackSecondaryColor { get; set; } = Color.Empty;
        public GradientStyle BackGradientStyle { get; set; }
        public Color BorderColor { get; set; } = Color.Black;
        public ChartDashStyle BorderDashStyle { get; set; }
        public int BorderWidth { get; set; } = 1;
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
        public bool IsSameFontSizeForAllAxes { get; set; }
        public ElementPosition Position { get; } = new ElementPosition();
        public bool Visible { get; set; } = true;
    }

    public class Cursor
    {
        public double Interval { get; set; } = 1;
        public bool IsUserSelectionEnabled { get; set; }
        public Color SelectionColor { get; set; } = Color.LightGray;
        public Color LineColor { get; set; } = Color.Red;
        public AxisType AxisType { get; set; }
        public double Position { get; set; } = double.NaN;
        public double SelectionStart { get; set; } = double.NaN;
        public double SelectionEnd { get; set; } = double.NaN;
    }

    public class Axis
    {
        internal readonly ChartArea Area;
        // The range painted last, and where: value limits (log10 for a log axis) and pixels.
        internal double DrawMin, DrawMax, DrawInterval;
        internal float PixLow, PixHigh, ChartSize = 1;

        internal Axis(ChartArea area, AxisName name) { Area = area; AxisName = name; ScaleView = new AxisScaleView(this); }
        public Axis() : this(null, AxisName.X) { }
        public AxisName AxisName { get; }
        public AxisEnabled Enabled { get; set; }
        public bool IsLogarithmic { get; set; }
        public bool IsMarksNextToAxis { get; set; } = true;
        public bool IsStartedFromZero { get; set; }
        public bool IsMarginVisible { get; set; } = true;
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public double Interval { get; set; }
        public IntervalAutoMode IntervalAutoMode { get; set; }
        public Color InterlacedColor { get; set; }
        public Color LineColor { get; set; } = Color.Black;
        public string Title { get; set; } = "";
        public Font TitleFont { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Color TitleForeColor { get; set; } = Color.Black;
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public Grid MajorGrid { get; } = new Grid { Enabled = true };
        public Grid MinorGrid { get; } = new Grid();
        public TickMark MajorTickMark { get; } = new TickMark { Enabled = true };
        public TickMark MinorTickMark { get; } = new TickMark();
        public AxisScaleView ScaleView { get; }
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();

        internal double ToScale(double v) => IsLogarithmic ? Math.Log10(v) : v;
        internal double FromScale(double v) => IsLogarithmic ? Math.Pow(10, v) : v;

        /// <summary>Pixel of a value (in the axis scale) on the last painted chart.</summary>
        internal float Pixel(double scaled) => (float)(PixLow + (scaled - DrawMin) / (DrawMax - DrawMin) * (PixHigh - PixLow));
        internal double ScaledAt(float pixel) => DrawMin + (pixel - PixLow) / (PixHigh - PixLow) * (DrawMax - DrawMin);

        /// <summary>Position in percent of the chart's size, as the real control gives it.</summary>
        public double ValueToPosition(double value) => Pixel(ToScale(value)) * 100.0 / ChartSize;
        public double PositionToValue(double position) => FromScale(ScaledAt((float)(position * ChartSize / 100.0)));
    }

    public class LabelStyle
    {
        public string Format { get; set; } = "";
        public double Interval { get; set; }
        public double IntervalOffset { get; set; }
        public DateTimeIntervalType IntervalOffsetType { get; set; }
        public DateTimeIntervalType IntervalType { get; set; }
        public bool TruncatedLabels { get; set; }
        public bool IsEndLabelVisible { get; set; } = true;
        public bool Enabled { get; set; } = true;
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Color ForeColor { get; set; } = Color.Black;
        public int Angle { get; set; }
    }

    public class Grid
    {
        public bool Enabled { get; set; }
        public double Interval { get; set; }
        public double IntervalOffset { get; set; }
        public DateTimeIntervalType IntervalOffsetType { get; set; }
        public DateTimeIntervalType IntervalType { get; set; }
        public Color LineColor { get; set; } = Color.Black;
        public ChartDashStyle LineDashStyle { get; set; } = ChartDashStyle.Solid;
        public int LineWidth { get; set; } = 1;
    }

    public class TickMark : Grid
    {
        public float Size { get; set; } = 1;
        public TickMarkStyle TickMarkStyle { get; set; } = TickMarkStyle.OutsideArea;
    }

    public class AxisScrollBar
    {
        public ScrollBarButtonStyles ButtonStyle { get; set; }
        public bool IsPositionedInside { get; set; } = true;
        public bool Enabled { get; set; } = true;
    }

    /// <summary>The zoomed view of an axis: a stack of (start, end) ranges in axis values.</summary>
    public class AxisScaleView
    {
        private readonly Axis axis;
        private readonly Stack<double[]> views = new Stack<double[]>();
        internal AxisScaleView(Axis a) { axis = a; }
        public double SmallScrollMinSize { get; set; } = 1;
        public bool IsZoomed => views.Count > 0;
        public double Position => IsZoomed ? views.Peek()[0] : double.NaN;
        public double Size => IsZoomed ? views.Peek()[1] - views.Peek()[0] : double.NaN;
        public double ViewMinimum => IsZoomed ? views.Peek()[0] : axis.FromScale(axis.DrawMin);
        public double ViewMaximum => IsZoomed ? views.Peek()[1] : axis.FromScale(axis.DrawMax);
        public void Zoom(double viewStart, double viewEnd) => Zoom(viewStart, viewEnd - viewStart, DateTimeIntervalType.Auto, true);
        public void Zoom(double viewPosition, double viewSize, DateTimeIntervalType viewSizeType) => Zoom(viewPosition, viewSize, viewSizeType, true);
        public void Zoom(double viewPosition, double viewSize, DateTimeIntervalType viewSizeType, bool saveState)
        {
            if (!saveState && views.Count > 0) views.Pop();
            views.Push(new[] { viewPosition, viewPosition + viewSize });
            axis.Area?.Chart?.Invalidate();
        }
        /// <summary>Steps back the given number of zoom levels; 0 drops them all.</summary>
        public void ZoomReset(int numberOfViews)
        {
            if (numberOfViews <= 0) views.Clear();
            for (int i = 0; i < numberOfViews && views.Count > 0; i++) views.Pop();
            axis.Area?.Chart?.Invalidate();
        }
        public void ZoomReset() => ZoomReset(1);
    }

    public class DataPoint
    {
        public DataPoint() { }
        public DataPoint(double xValue, double yValue) { XValue = xValue; YValues = new[] { yValue }; }
        public DataPoint(double xValue, double[] yValues) { XValue = xValue; YValues = yValues; }
        public double XValue { get; set; }
        public double[] YValues { get; set; } = { 0 };
        public bool IsEmpty { get; set; }
        public Color Color { get; set; } = Color.Empty;
        public string Label { get; set; } = "";
        public string AxisLabel { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public object Tag { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; }
        public Color MarkerColor { get; set; } = Color.Empty;
        public int BorderWidth { get; set; }
        public double GetValueByName(string valueName)
        {
            string n = valueName.ToUpperInvariant();
            if (n == "X") return XValue;
            if (n.StartsWith("Y")) { int k = n.Length > 1 ? int.Parse(n.Substring(1)) - 1 : 0; return YValues[k]; }
            throw new ArgumentException(valueName);
        }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        private readonly Series series;
        internal DataPointCollection(Series s) { series = s; }
        /// <summary>
        /// Only adding and clearing points invalidate the chart in this stub. Removing or replacing
        /// a point leaves the last painting in place until something else invalidates the chart.
        /// The real control repaints on any change to the points.
        /// </summary>
        protected override void InsertItem(int index, DataPoint item) { base.InsertItem(index, item); series.Chart?.Invalidate(); }
        protected override void ClearItems() { base.ClearItems(); series.Chart?.Invalidate(); }

        public int AddXY(object xValue, params object[] yValue)
        {
            Add(Point(xValue, yValue));
            return Count - 1;
        }
        public DataPoint Add(params double[] y) { var p = new DataPoint(Count + 1, y); Add(p); return p; }

        /// <summary>Replaces the points with one per x value; a missing y (Nothing) gives an empty point.</summary>
        public void DataBindXY(IEnumerable xValue, params IEnumerable[] yValues)
        {
            var xs = new List<object>();
            foreach (object x in xValue) xs.Add(x);
            var ys = new List<object[]>();
            foreach (IEnumerable y in yValues) { var l = new List<object>(); foreach (object v in y) l.Add(v); ys.Add(l.ToArray()); }
            Items.Clear();
            for (int i = 0; i < xs.Count; i++)
            {
                var y = new object[ys.Count];
                for (int k = 0; k < ys.Count; k++) y[k] = i < ys[k].Length ? ys[k][i] : null;
                Items.Add(Point(xs[i], y));
            }
            series.Chart?.Invalidate();
        }

        private static DataPoint Point(object x, object[] y)
        {
            var p = new DataPoint { XValue = x == null || x is string ? 0 : Convert.ToDouble(x) };
            if (y.Length == 0 || Array.Exists(y, v => v == null || v is DBNull)) { p.IsEmpty = true; p.YValues = new double[Math.Max(1, y.Length)]; }
            else p.YValues = Array.ConvertAll(y, Convert.ToDouble);
            if (x is string s) p.AxisLabel = s;
            return p;
        }

        public DataPoint FindMaxByValue(string valueName = "Y", int startIndex = 0)
        {
            DataPoint best = null;
            for (int i = startIndex; i < Count; i++) if (best == null || this[i].GetValueByName(valueName) > best.GetValueByName(valueName)) best = this[i];
            return best;
        }
        public DataPoint FindMinByValue(string valueName = "Y", int startIndex = 0)
        {
            DataPoint best = null;
            for (int i = startIndex; i < Count; i++) if (best == null || this[i].GetValueByName(valueName) < best.GetValueByName(valueName)) best = this[i];
            return best;
        }
    }

    public class Series : INamed
    {
        internal Chart Chart;
        public Series() { Points = new DataPointCollection(this); }
        public Series(string name) : this() { Name = name; }
        public string Name { get; set; }
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public bool Enabled { get; set; } = true;
        public bool IsVisibleInLegend { get; set; } = true;
        public string LegendText { get; set; } = "";
        public string ToolTip { get; set; } = "";
        public string Label { get; set; } = "";
        public Color Color { get; set; } = Color.Empty;
        public Color BorderColor { get; set; } = Color.Empty;
        public ChartDashStyle BorderDashStyle { get; set; } = ChartDashStyle.Solid;
        public int BorderWidth { get; set; } = 1;
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public Color MarkerColor { get; set; } = Color.Empty;
        public Color MarkerBorderColor { get; set; } = Color.Empty;
        public AxisType XAxisType { get; set; }
        public AxisType YAxisType { get; set; }
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Dictionary<string, string> CustomPropertiesDictionary { get; } = new Dictionary<string, string>();
        public string this[string name] { get => CustomPropertiesDictionary.TryGetValue(name, out var v) ? v : null; set => CustomPropertiesDictionary[name] = value; }
        public DataPointCollection Points { get; }
    }

    public class Title : INamed
    {
        public Title() { }
        public Title(string text) { Text = text; }
        public string Name { get; set; }
        public string Text { get; set; } = "";
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Empty;
        public TextOrientation TextOrientation { get; set; }
        public Docking Docking { get; set; } = Docking.Top;
        public ContentAlignment Alignment { get; set; } = ContentAlignment.MiddleCenter;
        public string DockedToChartArea { get; set; } = "NotSet";
        public bool IsDockedInsideChartArea { get; set; } = true;
        public bool Visible { get; set; } = true;
        public ElementPosition Position { get; } = new ElementPosition();
    }

    public class Legend : INamed
    {
        public Legend() { }
        public Legend(string name) { Name = name; }
        public string Name { get; set; }
        public Docking Docking { get; set; } = Docking.Right;
        public StringAlignment Alignment { get; set; } = StringAlignment.Near;
        public int TextWrapThreshold { get; set; } = 25;
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Color ForeColor { get; set; } = Color.Black;
        public Color BackColor { get; set; } = Color.Empty;
        public bool Enabled { get; set; } = true;
        public bool IsDockedInsideChartArea { get; set; }
        public string DockedToChartArea { get; set; } = "NotSet";
        public LegendStyle LegendStyle { get; set; } = LegendStyle.Table;
        public ElementPosition Position { get; } = new ElementPosition();
        public string Title { get; set; } = "";
    }

    public class BorderSkin
    {
        public Color BackColor { get; set; } = Color.Gray;
        public BorderSkinStyle SkinStyle { get; set; }
        public Color PageColor { get; set; } = Color.White;
    }

    public class ViewEventArgs : EventArgs
    {
        public ViewEventArgs(Axis axis, double newPosition, double newSize) { Axis = axis; NewPosition = newPosition; NewSize = newSize; }
        public Axis Axis { get; }
        public ChartArea ChartArea => Axis.Area;
        public double NewPosition { get; set; }
        public double NewSize { get; set; }
    }

    public class CursorEventArgs : EventArgs
    {
        public CursorEventArgs(ChartArea chartArea, Axis axis, double newSelectionStart, double newSelectionEnd)
        { ChartArea = chartArea; Axis = axis; NewSelectionStart = newSelectionStart; NewSelectionEnd = newSelectionEnd; NewPosition = newSelectionEnd; }
        public ChartArea ChartArea { get; }
        public Axis Axis { get; }
        public double NewSelectionStart { get; set; }
        public double NewSelectionEnd { get; set; }
        public double NewPosition { get; set; }
    }

    public class ChartPaintEventArgs : EventArgs
    {
        internal ChartPaintEventArgs(Chart chart, object element, Graphics graphics) { Chart = chart; ChartElement = element; ChartGraphics = new ChartGraphics(graphics); }
        public Chart Chart { get; }
        public object ChartElement { get; }
        public ChartGraphics ChartGraphics { get; }
    }

    public class ChartGraphics
    {
        internal ChartGraphics(Graphics g) { Graphics = g; }
        public Graphics Graphics { get; }
    }

    public class HitTestResult
    {
        public ChartElementType ChartElementType { get; internal set; }
        public Series Series { get; internal set; }
        public int PointIndex { get; internal set; } = -1;
        public ChartArea ChartArea { get; internal set; }
        public Axis Axis { get; internal set; }
        public object Object { get; internal set; }
    }
}
