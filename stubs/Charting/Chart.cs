// Stand-in for System.Windows.Forms.DataVisualization.Charting.Chart, whose Mono build is an empty
// shell. A plain WinForms control: it keeps the chart areas, axes, series and titles that the code
// sets and paints the series as lines, points or columns in each area's plot, with grids, axis
// labels, titles and a legend; it zooms on a mouse selection, hit-tests points, saves and prints
// its image, and raises the events that the programs handle.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public class Chart : Control, ISupportInitialize
    {
        private static readonly Color[] SeriesColors = { Color.Blue, Color.Red, Color.Green, Color.Orange, Color.Purple, Color.Teal, Color.Brown, Color.Magenta, Color.Olive, Color.Navy };
        private readonly Dictionary<ChartArea, Rectangle> plots = new Dictionary<ChartArea, Rectangle>();
        private Point? dragStart;
        private Point dragNow;
        private ChartArea dragArea;

        public Chart()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
            BackColor = Color.White;
            ChartAreas = new ChartAreaCollection { Owner = this };
            Series = new SeriesCollection { Owner = this };
            Titles = new TitleCollection { Owner = this };
            Legends = new LegendCollection { Owner = this };
            Annotations = new AnnotationCollection { Owner = this };
            Printing = new PrintingManager(this);
        }

        public ChartAreaCollection ChartAreas { get; }
        public SeriesCollection Series { get; }
        public TitleCollection Titles { get; }
        public LegendCollection Legends { get; }
        public AnnotationCollection Annotations { get; }
        public PrintingManager Printing { get; }
        public BorderSkin BorderSkin { get; } = new BorderSkin();
        public Color BorderlineColor { get; set; } = Color.White;
        public ChartDashStyle BorderlineDashStyle { get; set; }
        public AntiAliasingStyles AntiAliasing { get; set; } = AntiAliasingStyles.All;
        public bool SuppressExceptions { get; set; }
        /// <summary>
        /// The palette is stored but never read in this stub: a series with no colour takes one of
        /// the fixed colours above, chosen by its index in Series. The real Chart picks such
        /// colours from its Palette.
        /// </summary>
        public ChartColorPalette Palette { get; set; }
        public Color BackSecondaryColor { get; set; } = Color.Empty;
        public GradientStyle BackGradientStyle { get; set; }

        public event EventHandler<ViewEventArgs> AxisViewChanging;
        public event EventHandler<ViewEventArgs> AxisViewChanged;
        public event EventHandler<CursorEventArgs> SelectionRangeChanging;
        public event EventHandler<CursorEventArgs> SelectionRangeChanged;
        /// <summary>
        /// This stub never raises CursorPositionChanging or CursorPositionChanged, and clicking
        /// never moves a cursor. The real Chart raises both when a cursor with IsUserEnabled set is
        /// moved by a click.
        /// </summary>
        public event EventHandler<CursorEventArgs> CursorPositionChanging;
        public event EventHandler<CursorEventArgs> CursorPositionChanged;
        public event EventHandler<ChartPaintEventArgs> PrePaint;
        public event EventHandler<ChartPaintEventArgs> PostPaint;

        public void BeginInit() { }
        public void EndInit() { Invalidate(); }

        // ---- images -------------------------------------------------------------------------

        private Bitmap Image()
        {
            var bmp = new Bitmap(Math.Max(1, Width), Math.Max(1, Height));
            using (Graphics g = Graphics.FromImage(bmp)) Render(g, new Rectangle(0, 0, bmp.Width, bmp.Height));
            return bmp;
        }

        private static ImageFormat Format(ChartImageFormat f)
        {
            switch (f)
            {
                case ChartImageFormat.Jpeg: return ImageFormat.Jpeg;
                case ChartImageFormat.Png: return ImageFormat.Png;
                case ChartImageFormat.Bmp: return ImageFormat.Bmp;
                case ChartImageFormat.Tiff: return ImageFormat.Tiff;
                case ChartImageFormat.Gif: return ImageFormat.Gif;
                // Metafile formats (Emf, EmfPlus, EmfDual) throw NotSupportedException in this
                // stub. The real Chart saves those formats as metafiles.
                default: throw new NotSupportedException("The chart stand-in saves no metafile (" + f + ").");
            }
        }

        public void SaveImage(string imageFileName, ChartImageFormat format) { using (var b = Image()) b.Save(imageFileName, Format(format)); }
        public void SaveImage(string imageFileName, ImageFormat format) { using (var b = Image()) b.Save(imageFileName, format); }
        public void SaveImage(Stream imageStream, ChartImageFormat format) { SaveImage(imageStream, Format(format)); }
        /// <summary>Writes the image and leaves the stream at the image's start, ready to be read.</summary>
        public void SaveImage(Stream imageStream, ImageFormat format)
        {
            long start = imageStream.Position;
            using (var b = Image()) b.Save(imageStream, format);
            if (imageStream.CanSeek) imageStream.Position = start;
        }

        // ---- hit test -----------------------------------------------------------------------

        public HitTestResult HitTest(int x, int y) { return HitTest(x, y, false); }
        /// <summary>
        /// In this stub, ignoreTransparent is ignored, and the result is only ever DataPoint,
        /// PlottingArea or Nothing. The real Chart also reports axes, axis labels, gridlines,
        /// legend items, titles and annotations, and it uses ignoreTransparent to decide whether
        /// transparent elements can be hit.
        /// </summary>
        public HitTestResult HitTest(int x, int y, bool ignoreTransparent)
        {
            foreach (var kv in plots)
            {
                ChartArea area = kv.Key;
                if (!kv.Value.Contains(x, y)) continue;
                foreach (Series s in SeriesOf(area))
                {
                    for (int i = 0; i < s.Points.Count; i++)
                    {
                        DataPoint p = s.Points[i];
                        if (p.IsEmpty) continue;
                        Axis ya = s.YAxisType == AxisType.Secondary ? area.AxisY2 : area.AxisY;
                        if (!Valid(area.AxisX, p.XValue)) continue;
                        float px = area.AxisX.Pixel(area.AxisX.ToScale(p.XValue));
                        for (int k = 0; k < p.YValues.Length; k++)
                        {
                            if (!Valid(ya, p.YValues[k])) continue;
                            float py = ya.Pixel(ya.ToScale(p.YValues[k]));
                            bool column = IsColumn(s.ChartType) && Math.Abs(px - x) <= ColumnHalf(area, s) && y >= Math.Min(py, BasePixel(area, s, ya, p)) && y <= Math.Max(py, BasePixel(area, s, ya, p));
                            if (column || Math.Abs(px - x) <= 6 && Math.Abs(py - y) <= 6)
                                return new HitTestResult { ChartElementType = ChartElementType.DataPoint, Series = s, PointIndex = i, ChartArea = area, Object = p };
                        }
                    }
                }
                return new HitTestResult { ChartElementType = ChartElementType.PlottingArea, ChartArea = area, Object = area };
            }
            return new HitTestResult { ChartElementType = ChartElementType.Nothing };
        }

        // ---- zoom by mouse selection ----------------------------------------------------------

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            if (e.Button != MouseButtons.Left) return;
            foreach (var kv in plots)
                if (kv.Value.Contains(e.Location) && (kv.Key.CursorX.IsUserSelectionEnabled || kv.Key.CursorY.IsUserSelectionEnabled))
                { dragStart = e.Location; dragNow = e.Location; dragArea = kv.Key; }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (dragStart == null) return;
            dragNow = e.Location;
            Invalidate();
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (dragStart == null) return;
            Point a = dragStart.Value;
            ChartArea area = dragArea;
            dragStart = null;
            Invalidate();
            if (area.CursorX.IsUserSelectionEnabled && Math.Abs(e.X - a.X) > 4)
                Select(area, area.CursorX, area.AxisX, a.X, e.X);
            if (area.CursorY.IsUserSelectionEnabled && Math.Abs(e.Y - a.Y) > 4)
                Select(area, area.CursorY, area.CursorY.AxisType == AxisType.Secondary ? area.AxisY2 : area.AxisY, a.Y, e.Y);
        }

        private void Select(ChartArea area, Cursor cursor, Axis axis, int p1, int p2)
        {
            double v1 = axis.FromScale(axis.ScaledAt(p1)), v2 = axis.FromScale(axis.ScaledAt(p2));
            var c = new CursorEventArgs(area, axis, v1, v2);
            SelectionRangeChanging?.Invoke(this, c);
            cursor.SelectionStart = c.NewSelectionStart;
            cursor.SelectionEnd = c.NewSelectionEnd;
            SelectionRangeChanged?.Invoke(this, c);
            double lo = Math.Min(c.NewSelectionStart, c.NewSelectionEnd), hi = Math.Max(c.NewSelectionStart, c.NewSelectionEnd);
            var v = new ViewEventArgs(axis, lo, hi - lo);
            AxisViewChanging?.Invoke(this, v);
            // This stub zooms after every selection wider than 4 pixels without checking the axis
            // ScaleView.Zoomable flag. The real Chart zooms on a user selection only when that
            // flag is true.
            axis.ScaleView.Zoom(v.NewPosition, v.NewSize, DateTimeIntervalType.Auto, true);
            AxisViewChanged?.Invoke(this, v);
        }

        // ---- painting -----------------------------------------------------------------------

        protected override void OnPaint(PaintEventArgs e)
        {
            try
            {
                Render(e.Graphics, ClientRectangle);
                if (dragStart != null)
                {
                    Rectangle plot = plots[dragArea];
                    Point a = dragStart.Value;
                    var r = Rectangle.FromLTRB(Math.Min(a.X, dragNow.X), Math.Min(a.Y, dragNow.Y), Math.Max(a.X, dragNow.X), Math.Max(a.Y, dragNow.Y));
                    if (!dragArea.CursorY.IsUserSelectionEnabled) r = Rectangle.FromLTRB(r.Left, plot.Top, r.Right, plot.Bottom);
                    if (!dragArea.CursorX.IsUserSelectionEnabled) r = Rectangle.FromLTRB(plot.Left, r.Top, plot.Right, r.Bottom);
                    using (var b = new SolidBrush(Color.FromArgb(90, dragArea.CursorX.SelectionColor))) e.Graphics.FillRectangle(b, Rectangle.Intersect(r, plot));
                }
            }
            catch (Exception ex) when (SuppressExceptions)
            {
                e.Graphics.DrawString(ex.Message, Font, Brushes.Red, 4, 4);
            }
            base.OnPaint(e);
        }

        internal IEnumerable<Series> SeriesOf(ChartArea area)
        {
            foreach (Series s in Series)
                if (s.Enabled && (s.ChartArea == area.Name || (string.IsNullOrEmpty(s.ChartArea) && ChartAreas.IndexOf(area) == 0)))
                    yield return s;
        }

        private static bool IsColumn(SeriesChartType t) => t == SeriesChartType.Column || t == SeriesChartType.RangeColumn || t == SeriesChartType.StackedColumn;
        private static bool IsPoint(SeriesChartType t) => t == SeriesChartType.Point || t == SeriesChartType.FastPoint || t == SeriesChartType.Bubble;
        private static bool Valid(Axis a, double v) => !double.IsNaN(v) && !double.IsInfinity(v) && (!a.IsLogarithmic || v > 0);

        private void Render(Graphics g, Rectangle bounds)
        {
            plots.Clear();
            g.SmoothingMode = (AntiAliasing & AntiAliasingStyles.Graphics) != 0 ? SmoothingMode.AntiAlias : SmoothingMode.None;
            using (var b = new SolidBrush(BackColor)) g.FillRectangle(b, bounds);
            // In this stub the border is always a solid one-pixel rectangle in BorderlineColor,
            // whatever the dash style, and any skin style draws no skin frame. The chart's own
            // BackSecondaryColor and BackGradientStyle are never painted. The real Chart draws the
            // dash style, the skin frame and the back gradient.
            if (BorderSkin.SkinStyle != BorderSkinStyle.None || BorderlineDashStyle != ChartDashStyle.NotSet)
                using (var p = new Pen(BorderlineColor)) g.DrawRectangle(p, bounds.X, bounds.Y, bounds.Width - 1, bounds.Height - 1);

            var free = Rectangle.Inflate(bounds, -4, -4);
            int autoTop = free.Top;
            foreach (Title t in Titles)
            {
                if (!t.Visible || string.IsNullOrEmpty(t.Text)) continue;
                RectangleF r;
                if (t.Position.Auto)
                {
                    int h = (int)g.MeasureString(t.Text, t.Font).Height + 2;
                    r = new RectangleF(free.Left, autoTop, free.Width, h);
                    autoTop += h;
                }
                else
                {
                    r = Percent(bounds, t.Position);
                    if (t.Position.Height >= 50) { if (t.Position.X < 50) free = Rectangle.FromLTRB((int)r.Right, free.Top, free.Right, free.Bottom); else free = Rectangle.FromLTRB(free.Left, free.Top, (int)r.Left, free.Bottom); }
                    else if (t.Position.Y < 50) free = Rectangle.FromLTRB(free.Left, Math.Max(free.Top, (int)r.Bottom), free.Right, free.Bottom);
                    else free = Rectangle.FromLTRB(free.Left, free.Top, free.Right, Math.Min(free.Bottom, (int)r.Top));
                }
                DrawText(g, t.Text, t.Font, t.ForeColor, r, t.TextOrientation == TextOrientation.Rotated270 ? -90 : t.TextOrientation == TextOrientation.Rotated90 ? 90 : 0);
            }
            free = Rectangle.FromLTRB(free.Left, Math.Max(free.Top, autoTop), free.Right, free.Bottom);

            foreach (Legend l in Legends)
                if (l.Enabled) free = DrawLegend(g, l, free);

            var areas = new List<ChartArea>();
            foreach (ChartArea a in ChartAreas) if (a.Visible) areas.Add(a);
            for (int i = 0; i < areas.Count; i++)
            {
                ChartArea a = areas[i];
                Rectangle r = a.Position.Auto
                    ? new Rectangle(free.Left, free.Top + free.Height * i / areas.Count, free.Width, free.Height / areas.Count)
                    : Rectangle.Round(Percent(bounds, a.Position));
                PrePaint?.Invoke(this, new ChartPaintEventArgs(this, a, g));
                DrawArea(g, a, r, bounds.Size);
                PostPaint?.Invoke(this, new ChartPaintEventArgs(this, a, g));
            }
        }

        private static RectangleF Percent(Rectangle b, ElementPosition p) =>
            new RectangleF(b.Left + b.Width * p.X / 100f, b.Top + b.Height * p.Y / 100f, b.Width * p.Width / 100f, b.Height * p.Height / 100f);

        private static void DrawText(Graphics g, string text, Font font, Color color, RectangleF r, float angle)
        {
            using (var b = new SolidBrush(color))
            using (var f = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
            {
                if (angle == 0) { g.DrawString(text, font, b, r, f); return; }
                GraphicsState s = g.Save();
                g.TranslateTransform(r.Left + r.Width / 2, r.Top + r.Height / 2);
                g.RotateTransform(angle);
                g.DrawString(text, font, b, new RectangleF(-r.Height / 2, -r.Width / 2, r.Height, r.Width), f);
                g.Restore(s);
            }
        }

        private Color ColorOf(Series s) => s.Color.IsEmpty ? SeriesColors[Series.IndexOf(s) % SeriesColors.Length] : s.Color;

        private Rectangle DrawLegend(Graphics g, Legend l, Rectangle free)
        {
            var items = new List<Series>();
            foreach (Series s in Series)
                if (s.Enabled && s.IsVisibleInLegend && (s.Legend == l.Name || (string.IsNullOrEmpty(s.Legend) && Legends.IndexOf(l) == 0)))
                    items.Add(s);
            if (items.Count == 0) return free;
            int h = (int)g.MeasureString("Ag", l.Font).Height + 2;
            var widths = new List<int>();
            foreach (Series s in items) widths.Add(24 + (int)g.MeasureString(Text(s), l.Font).Width + 8);
            bool row = l.Docking == Docking.Top || l.Docking == Docking.Bottom;
            if (row)
            {
                // Items flow in centred rows that wrap at the chart's width.
                var rows = new List<List<int>>{ new List<int>() };
                int used = 0;
                for (int i = 0; i < items.Count; i++)
                {
                    if (used + widths[i] > free.Width && rows[rows.Count - 1].Count > 0) { rows.Add(new List<int>()); used = 0; }
                    rows[rows.Count - 1].Add(i);
                    used += widths[i];
                }
                int y = l.Docking == Docking.Top ? free.Top : free.Bottom - h * rows.Count;
                foreach (List<int> r in rows)
                {
                    int total = 0; foreach (int i in r) total += widths[i];
                    int x = free.Left + Math.Max(0, (free.Width - total) / 2);
                    foreach (int i in r) { DrawItem(g, l, items[i], x, y, h); x += widths[i]; }
                    y += h;
                }
                int height = h * rows.Count + 2;
                return l.Docking == Docking.Top ? Rectangle.FromLTRB(free.Left, free.Top + height, free.Right, free.Bottom) : Rectangle.FromLTRB(free.Left, free.Top, free.Right, free.Bottom - height);
            }
            int width = 0; foreach (int w in widths) width = Math.Max(width, w);
            int lx = l.Docking == Docking.Right ? free.Right - width : free.Left;
            for (int i = 0; i < items.Count; i++) DrawItem(g, l, items[i], lx, free.Top + i * h, h);
            return l.Docking == Docking.Right ? Rectangle.FromLTRB(free.Left, free.Top, free.Right - width - 4, free.Bottom) : Rectangle.FromLTRB(free.Left + width + 4, free.Top, free.Right, free.Bottom);
        }

        private static string Text(Series s) => string.IsNullOrEmpty(s.LegendText) ? s.Name : s.LegendText;

        private void DrawItem(Graphics g, Legend l, Series s, int x, int y, int h)
        {
            using (var p = new Pen(ColorOf(s), 2) { DashStyle = Dash(s.BorderDashStyle) })
                g.DrawLine(p, x + 2, y + h / 2, x + 20, y + h / 2);
            using (var b = new SolidBrush(l.ForeColor)) g.DrawString(Text(s), l.Font, b, x + 24, y);
        }

        private static DashStyle Dash(ChartDashStyle d)
        {
            switch (d)
            {
                case ChartDashStyle.Dash: return DashStyle.Dash;
                case ChartDashStyle.DashDot: return DashStyle.DashDot;
                case ChartDashStyle.DashDotDot: return DashStyle.DashDotDot;
                case ChartDashStyle.Dot: return DashStyle.Dot;
                default: return DashStyle.Solid;
            }
        }

        /// <summary>Sets the axis' painted range (in its scale: log10 for a log axis) and step.</summary>
        private static void Scale(Axis a, double min, double max, float pixels, bool horizontal)
        {
            if (a.ScaleView.IsZoomed)
            {
                min = a.ToScale(a.ScaleView.ViewMinimum);
                max = a.ToScale(a.ScaleView.ViewMaximum);
            }
            else
            {
                if (!double.IsNaN(a.Minimum)) min = a.ToScale(a.Minimum);
                if (!double.IsNaN(a.Maximum)) max = a.ToScale(a.Maximum);
            }
            if (double.IsNaN(min) || double.IsNaN(max) || double.IsInfinity(min) || double.IsInfinity(max)) { min = 0; max = a.IsLogarithmic ? 2 : 100; }
            if (max <= min) { min -= 1; max += 1; }
            double step;
            if (a.IsLogarithmic) step = Math.Max(1, Math.Ceiling((max - min) / Math.Max(1, pixels / 50)));
            else if (a.Interval > 0) step = a.Interval;
            else
            {
                double raw = (max - min) / Math.Max(1, pixels / (horizontal ? 80 : 40));
                double mag = Math.Pow(10, Math.Floor(Math.Log10(raw)));
                double n = raw / mag;
                step = (n <= 1 ? 1 : n <= 2 ? 2 : n <= 5 ? 5 : 10) * mag;
            }
            if (!a.ScaleView.IsZoomed)
            {
                if (double.IsNaN(a.Minimum)) min = Math.Floor(min / step + 1e-9) * step;
                if (double.IsNaN(a.Maximum)) max = Math.Ceiling(max / step - 1e-9) * step;
                if (max <= min) max = min + step;
            }
            a.DrawMin = min; a.DrawMax = max; a.DrawInterval = step;
        }

        private static void Range(Axis a, double v, ref double min, ref double max)
        {
            if (!Valid(a, v)) return;
            double s = a.ToScale(v);
            if (double.IsNaN(min) || s < min) min = s;
            if (double.IsNaN(max) || s > max) max = s;
        }

        private static string Label(Axis a, double scaled)
        {
            double v = a.FromScale(scaled);
            if (Math.Abs(v) < 1e-12) v = 0;
            return string.IsNullOrEmpty(a.LabelStyle.Format) ? v.ToString("G6") : v.ToString(a.LabelStyle.Format);
        }

        private static IEnumerable<double> Ticks(Axis a)
        {
            double first = Math.Ceiling(a.DrawMin / a.DrawInterval - 1e-9) * a.DrawInterval;
            for (double v = first; v <= a.DrawMax + a.DrawInterval * 1e-9; v += a.DrawInterval) yield return v;
        }

        private void DrawArea(Graphics g, ChartArea area, Rectangle r, Size chartSize)
        {
            var series = new List<Series>(SeriesOf(area));
            double xMin = double.NaN, xMax = double.NaN, yMin = double.NaN, yMax = double.NaN, y2Min = double.NaN, y2Max = double.NaN;
            bool secondary = false;
            foreach (Series s in series)
            {
                bool sec = s.YAxisType == AxisType.Secondary;
                secondary |= sec;
                foreach (DataPoint p in s.Points)
                {
                    Range(area.AxisX, p.XValue, ref xMin, ref xMax);
                    if (p.IsEmpty) continue;
                    foreach (double y in p.YValues)
                        if (sec) Range(area.AxisY2, y, ref y2Min, ref y2Max); else Range(area.AxisY, y, ref yMin, ref yMax);
                }
                if (IsColumn(s.ChartType) && !double.IsNaN(yMin) && !area.AxisY.IsLogarithmic) { yMin = Math.Min(yMin, 0); yMax = Math.Max(yMax, 0); }
            }
            if (area.AxisY.IsStartedFromZero && !area.AxisY.IsLogarithmic && !double.IsNaN(yMin)) { yMin = Math.Min(yMin, 0); yMax = Math.Max(yMax, 0); }
            if (area.AxisY2.IsStartedFromZero && !area.AxisY2.IsLogarithmic && !double.IsNaN(y2Min)) { y2Min = Math.Min(y2Min, 0); y2Max = Math.Max(y2Max, 0); }
            if (double.IsNaN(y2Min)) { y2Min = yMin; y2Max = yMax; }
            bool showY2 = area.AxisY2.Enabled == AxisEnabled.True || (area.AxisY2.Enabled == AxisEnabled.Auto && secondary);
            bool showX = area.AxisX.Enabled != AxisEnabled.False, showY = area.AxisY.Enabled != AxisEnabled.False;

            Font lf = area.AxisY.LabelStyle.Font;
            int lh = (int)g.MeasureString("0", lf).Height;
            // First pass with a guessed plot to find the label widths, then the final plot.
            var plot = Rectangle.FromLTRB(r.Left + 50, r.Top + lh / 2 + 2, r.Right - (showY2 ? 50 : 12), r.Bottom - (showX ? lh + 6 : 4));
            for (int pass = 0; pass < 2; pass++)
            {
                Scale(area.AxisY, yMin, yMax, plot.Height, false);
                Scale(area.AxisY2, y2Min, y2Max, plot.Height, false);
                Scale(area.AxisX, xMin, xMax, plot.Width, true);
                int wy = 0, wy2 = 0;
                foreach (double t in Ticks(area.AxisY)) wy = Math.Max(wy, (int)g.MeasureString(Label(area.AxisY, t), lf).Width);
                foreach (double t in Ticks(area.AxisY2)) wy2 = Math.Max(wy2, (int)g.MeasureString(Label(area.AxisY2, t), lf).Width);
                plot = Rectangle.FromLTRB(r.Left + (showY ? wy + 8 : 4), plot.Top, r.Right - (showY2 ? wy2 + 8 : 12), plot.Bottom);
            }
            if (plot.Width < 10 || plot.Height < 10) return;
            plots[area] = plot;
            area.AxisX.PixLow = plot.Left; area.AxisX.PixHigh = plot.Right; area.AxisX.ChartSize = chartSize.Width;
            foreach (Axis a in new[] { area.AxisY, area.AxisY2 }) { a.PixLow = plot.Bottom; a.PixHigh = plot.Top; a.ChartSize = chartSize.Height; }

            Brush back = area.BackGradientStyle != GradientStyle.None && !area.BackSecondaryColor.IsEmpty
                ? (Brush)new LinearGradientBrush(plot, area.BackColor, area.BackSecondaryColor, area.BackGradientStyle == GradientStyle.DiagonalLeft ? 45f : area.BackGradientStyle == GradientStyle.TopBottom ? 90f : 0f)
                : new SolidBrush(area.BackColor);
            using (back) g.FillRectangle(back, plot);

            DrawGrids(g, area.AxisX, plot, true);
            DrawGrids(g, area.AxisY, plot, false);
            if (showY2) DrawGrids(g, area.AxisY2, plot, false);

            GraphicsState state = g.Save();
            g.SetClip(plot);
            foreach (Series s in series) DrawSeries(g, area, s);
            foreach (Annotation a in Annotations) DrawAnnotation(g, area, a, plot);
            g.Restore(state);

            using (var p = new Pen(area.BorderColor)) g.DrawRectangle(p, plot);
            using (var b = new SolidBrush(area.AxisY.LabelStyle.ForeColor))
            {
                if (showX) foreach (double t in Ticks(area.AxisX)) { string s = Label(area.AxisX, t); float w = g.MeasureString(s, lf).Width; g.DrawString(s, lf, b, area.AxisX.Pixel(t) - w / 2, plot.Bottom + 3); }
                if (showY) foreach (double t in Ticks(area.AxisY)) { string s = Label(area.AxisY, t); float w = g.MeasureString(s, lf).Width; g.DrawString(s, lf, b, plot.Left - w - 3, area.AxisY.Pixel(t) - lh / 2f); }
                if (showY2) foreach (double t in Ticks(area.AxisY2)) { string s = Label(area.AxisY2, t); g.DrawString(s, lf, b, plot.Right + 3, area.AxisY2.Pixel(t) - lh / 2f); }
            }
            if (!string.IsNullOrEmpty(area.AxisX.Title) && showX)
                DrawText(g, area.AxisX.Title, area.AxisX.TitleFont, area.AxisX.TitleForeColor, new RectangleF(plot.Left, plot.Bottom + lh + 2, plot.Width, lh + 4), 0);
        }

        /// <summary>A horizontal or vertical line annotation across the plot, at its anchor on the area's axes.</summary>
        private static void DrawAnnotation(Graphics g, ChartArea area, Annotation a, Rectangle plot)
        {
            // This stub draws only LineAnnotation subclasses, as a full-width or full-height line
            // at the anchor; every other annotation type is skipped. The real Chart also draws
            // text, callout, rectangle, ellipse, polygon and image annotations, and it honours
            // annotation sizes and offsets.
            if (!a.Visible || !(a is LineAnnotation) || (a.ClipToChartArea != area.Name && !a.YAxisName.StartsWith(area.Name + "\\r"))) return;
            Axis ya = a.YAxisName.EndsWith("Y2") ? area.AxisY2 : area.AxisY;
            using (var p = new Pen(a.LineColor, a.LineWidth) { DashStyle = Dash(a.LineDashStyle) })
            {
                if (a is VerticalLineAnnotation) { if (Valid(area.AxisX, a.AnchorX)) Line(g, p, area.AxisX.Pixel(area.AxisX.ToScale(a.AnchorX)), plot, true); }
                else if (Valid(ya, a.AnchorY)) Line(g, p, ya.Pixel(ya.ToScale(a.AnchorY)), plot, false);
            }
        }

        private static void DrawGrids(Graphics g, Axis a, Rectangle plot, bool vertical)
        {
            if (a.MinorGrid.Enabled)
                using (var p = new Pen(a.MinorGrid.LineColor) { DashStyle = Dash(a.MinorGrid.LineDashStyle) })
                {
                    var minor = new List<double>();
                    if (a.IsLogarithmic)
                        for (double d = Math.Floor(a.DrawMin); d < a.DrawMax; d++) for (int k = 2; k <= 9; k++) minor.Add(d + Math.Log10(k));
                    else
                    {
                        double step = a.MinorGrid.Interval > 0 && a.MinorGrid.Interval < a.DrawInterval ? a.MinorGrid.Interval : a.DrawInterval / 5;
                        for (double v = Math.Ceiling(a.DrawMin / step) * step; v <= a.DrawMax; v += step) minor.Add(v);
                    }
                    foreach (double v in minor) if (v > a.DrawMin && v < a.DrawMax) Line(g, p, a.Pixel(v), plot, vertical);
                }
            if (a.MajorGrid.Enabled)
                using (var p = new Pen(a.MajorGrid.LineColor) { DashStyle = Dash(a.MajorGrid.LineDashStyle) })
                    foreach (double v in Ticks(a)) Line(g, p, a.Pixel(v), plot, vertical);
        }

        private static void Line(Graphics g, Pen p, float at, Rectangle plot, bool vertical)
        {
            if (vertical) g.DrawLine(p, at, plot.Top, at, plot.Bottom); else g.DrawLine(p, plot.Left, at, plot.Right, at);
        }

        private static float Clamp(float v) => Math.Max(-100000f, Math.Min(100000f, v));

        private float ColumnHalf(ChartArea area, Series s)
        {
            double gap = double.MaxValue;
            for (int i = 1; i < s.Points.Count; i++)
                gap = Math.Min(gap, Math.Abs(area.AxisX.Pixel(area.AxisX.ToScale(s.Points[i].XValue)) - area.AxisX.Pixel(area.AxisX.ToScale(s.Points[i - 1].XValue))));
            if (gap == double.MaxValue || gap < 2) gap = 20;
            return (float)(gap * 0.4);
        }

        private static float BasePixel(ChartArea area, Series s, Axis ya, DataPoint p)
        {
            if (s.ChartType == SeriesChartType.RangeColumn && p.YValues.Length > 1) return ya.Pixel(ya.ToScale(p.YValues[0]));
            return ya.Pixel(Math.Max(ya.DrawMin, Math.Min(ya.DrawMax, ya.IsLogarithmic ? ya.DrawMin : 0)));
        }

        private void DrawSeries(Graphics g, ChartArea area, Series s)
        {
            Color color = ColorOf(s);
            if (color.A == 0 || s.Points.Count == 0) return;
            Axis xa = area.AxisX, ya = s.YAxisType == AxisType.Secondary ? area.AxisY2 : area.AxisY;
            // In this stub, StackedColumn points are drawn like plain columns from the base line
            // and are not stacked on each other. Every chart type that is neither a column nor a
            // point type (such as Area, Bar, Pie or Spline) falls through to a straight polyline.
            // The real Chart renders each of these types in its own way.
            if (IsColumn(s.ChartType))
            {
                float half = ColumnHalf(area, s);
                foreach (DataPoint p in s.Points)
                {
                    if (p.IsEmpty || !Valid(xa, p.XValue)) continue;
                    double top = s.ChartType == SeriesChartType.RangeColumn && p.YValues.Length > 1 ? p.YValues[1] : p.YValues[0];
                    if (!Valid(ya, top)) continue;
                    float x = xa.Pixel(xa.ToScale(p.XValue)), y1 = ya.Pixel(ya.ToScale(top)), y0 = BasePixel(area, s, ya, p);
                    using (var b = new SolidBrush(p.Color.IsEmpty ? color : p.Color))
                        g.FillRectangle(b, Clamp(x - half), Clamp(Math.Min(y0, y1)), 2 * half, Math.Max(1, Math.Abs(y1 - y0)));
                }
                return;
            }
            if (IsPoint(s.ChartType) || s.MarkerStyle != MarkerStyle.None)
            {
                foreach (DataPoint p in s.Points)
                {
                    if (p.IsEmpty || !Valid(xa, p.XValue) || !Valid(ya, p.YValues[0])) continue;
                    float x = Clamp(xa.Pixel(xa.ToScale(p.XValue))), y = Clamp(ya.Pixel(ya.ToScale(p.YValues[0])));
                    int m = p.MarkerSize > 0 ? p.MarkerSize : s.MarkerSize;
                    Color c = !p.MarkerColor.IsEmpty ? p.MarkerColor : !p.Color.IsEmpty ? p.Color : !s.MarkerColor.IsEmpty ? s.MarkerColor : color;
                    bool square = (p.MarkerStyle != MarkerStyle.None ? p.MarkerStyle : s.MarkerStyle) == MarkerStyle.Square;
                    using (var b = new SolidBrush(c))
                        if (square) g.FillRectangle(b, x - m / 2f, y - m / 2f, m, m); else g.FillEllipse(b, x - m / 2f, y - m / 2f, m, m);
                    if (!s.MarkerBorderColor.IsEmpty)
                        using (var pen = new Pen(s.MarkerBorderColor))
                            if (square) g.DrawRectangle(pen, x - m / 2f, y - m / 2f, m, m); else g.DrawEllipse(pen, x - m / 2f, y - m / 2f, m, m);
                }
                if (IsPoint(s.ChartType)) return;
            }
            using (var pen = new Pen(color, Math.Max(1, s.BorderWidth)) { DashStyle = Dash(s.BorderDashStyle) })
            {
                var run = new List<PointF>();
                foreach (DataPoint p in s.Points)
                {
                    if (p.IsEmpty || !Valid(xa, p.XValue) || !Valid(ya, p.YValues[0])) { Flush(g, pen, run); continue; }
                    run.Add(new PointF(Clamp(xa.Pixel(xa.ToScale(p.XValue))), Clamp(ya.Pixel(ya.ToScale(p.YValues[0])))));
                }
                Flush(g, pen, run);
            }
        }

        private static void Flush(Graphics g, Pen pen, List<PointF> run)
        {
            if (run.Count > 1) g.DrawLines(pen, run.ToArray());
            run.Clear();
        }

        internal void PrintTo(Graphics g, Rectangle r) => Render(g, r);
    }

    /// <summary>Prints the chart's image on one page.</summary>
    public class PrintingManager
    {
        private readonly Chart chart;
        internal PrintingManager(Chart c)
        {
            chart = c;
            PrintDocument = new PrintDocument();
            PrintDocument.PrintPage += (s, e) =>
            {
                Rectangle m = e.MarginBounds;
                float k = Math.Min((float)m.Width / Math.Max(1, chart.Width), (float)m.Height / Math.Max(1, chart.Height));
                chart.PrintTo(e.Graphics, new Rectangle(m.Left, m.Top, (int)(chart.Width * k), (int)(chart.Height * k)));
            };
        }
        public PrintDocument PrintDocument { get; set; }
        public void PageSetup() { using (var d = new PageSetupDialog { Document = PrintDocument }) d.ShowDialog(); }
        public void Print(bool showPrintDialog)
        {
            if (showPrintDialog)
                using (var d = new PrintDialog { Document = PrintDocument })
                    if (d.ShowDialog() != DialogResult.OK) return;
            PrintDocument.Print();
        }
    }
}
