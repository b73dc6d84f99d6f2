/*
 * All drawing happens in OnRender. Both dependency properties carry AffectsRender, so assigning a
 * new Lines value or changing IsAutoScale triggers a redraw. Each render draws the frame and finds
 * one X and Y range shared by every line with two or more points. It then maps each such line into
 * that range as an open polyline and labels the four range limits.
 */
using MotorAutoSetup.Model;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Media;

namespace MotorAutoSetup.View.Controls
{
    /// <summary>
    /// Draws graph lines (CurrentGraphLineData) in a frame scaled to all their points, with the
    /// range of each axis written at its ends.
    /// </summary>
    public class LineGraph : FrameworkElement
    {
        public static readonly DependencyProperty LinesProperty = DependencyProperty.Register(
            nameof(Lines), typeof(IEnumerable<CurrentGraphLineData>), typeof(LineGraph),
            new FrameworkPropertyMetadata(null, FrameworkPropertyMetadataOptions.AffectsRender));

        public static readonly DependencyProperty IsAutoScaleProperty = DependencyProperty.Register(
            nameof(IsAutoScale), typeof(bool), typeof(LineGraph),
            new FrameworkPropertyMetadata(true, FrameworkPropertyMetadataOptions.AffectsRender));

        public IEnumerable<CurrentGraphLineData> Lines
        {
            get { return (IEnumerable<CurrentGraphLineData>)this.GetValue(LinesProperty); }
            set { this.SetValue(LinesProperty, value); }
        }

        /// <summary>false のとき縦軸は 0 を含む範囲にする</summary>
        public bool IsAutoScale
        {
            get { return (bool)this.GetValue(IsAutoScaleProperty); }
            set { this.SetValue(IsAutoScaleProperty, value); }
        }

        protected override void OnRender(DrawingContext dc)
        {
            // Margins of 50 px left, 5 top, 10 right and 20 bottom leave room for the labels, and
            // Max(0, …) keeps the size non-negative. For example, a 400×300 control gives a
            // 340×275 area from (50,5) to (390,280).
            var area = new Rect(50, 5, System.Math.Max(0, this.ActualWidth - 60), System.Math.Max(0, this.ActualHeight - 25));
            dc.DrawRectangle(Brushes.White, new Pen(Brushes.Gray, 1), area);
            // A null Lines counts as empty, and lines with fewer than two points are dropped, so
            // they neither draw nor affect the scale.
            var lines = (this.Lines ?? Enumerable.Empty<CurrentGraphLineData>()).Where(l => l.CurrentGraphPointList.Count > 1).ToList();
            // The empty frame stays drawn when there is nothing to plot.
            if (lines.Count == 0 || area.Width == 0 || area.Height == 0)
            {
                return;
            }
            var points = lines.SelectMany(l => l.CurrentGraphPointList).ToList();
            double minX = points.Min(p => p.Time), maxX = points.Max(p => p.Time);
            double minY = points.Min(p => p.Value), maxY = points.Max(p => p.Value);
            // This widens the range to include zero: values 2..8 become 0..8, and -3..-1 become
            // -3..0.
            if (!this.IsAutoScale)
            {
                minY = System.Math.Min(0, minY);
                maxY = System.Math.Max(0, maxY);
            }
            // This avoids dividing by zero below; if every value is 5, the range becomes 5..6 and
            // the flat line sits on the bottom edge.
            if (maxX == minX) { maxX = minX + 1; }
            if (maxY == minY) { maxY = minY + 1; }

            foreach (var line in lines)
            {
                var geometry = new StreamGeometry();
                using (var context = geometry.Open())
                {
                    bool first = true;
                    foreach (var p in line.CurrentGraphPointList)
                    {
                        // Flips Y because screen Y grows downward; with the area above and an X
                        // range of 0..10, time 5 maps to x = 50 + 0.5 × 340 = 220.
                        var point = new Point(area.Left + (p.Time - minX) / (maxX - minX) * area.Width, area.Bottom - (p.Value - minY) / (maxY - minY) * area.Height);
                        // The figure is neither filled nor closed, which gives an open line.
                        if (first) { context.BeginFigure(point, false, false); first = false; }
                        else { context.LineTo(point, true, false); }
                    }
                }
                // Alpha is copied as well, so translucent colours stay translucent.
                var color = Color.FromArgb(line.LineColor.A, line.LineColor.R, line.LineColor.G, line.LineColor.B);
                dc.DrawGeometry(null, new Pen(new SolidColorBrush(color), 1), geometry);
            }
            // Max Y goes at top-left and min Y 12 px above the bottom, with the X limits under the
            // frame; the max X label is shifted 40 px left to fit, and G4 keeps four significant
            // digits.
            this.DrawText(dc, maxY.ToString("G4"), new Point(0, area.Top));
            this.DrawText(dc, minY.ToString("G4"), new Point(0, area.Bottom - 12));
            this.DrawText(dc, minX.ToString("G4"), new Point(area.Left, area.Bottom + 2));
            this.DrawText(dc, maxX.ToString("G4"), new Point(area.Right - 40, area.Bottom + 2));
        }

        private void DrawText(DrawingContext dc, string text, Point origin)
        {
            var formatted = new FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, new Typeface("Segoe UI"), 10, Brushes.Black, 1.0);
            dc.DrawText(formatted, origin);
        }
    }
}
