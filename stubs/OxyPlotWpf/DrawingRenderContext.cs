// Stand-in part of OxyPlot.Wpf: draws what OxyPlot.Core lays out onto a WPF DrawingContext.
// Lines and polygons become stream geometries, text becomes formatted text; ellipses and
// rectangles come through the base class as polygons. Images are not drawn.
using System.Collections.Generic;
using System.Globalization;
using System.Windows;
using System.Windows.Media;

namespace OxyPlot.Wpf
{
    /// <summary>Render context over a WPF DrawingContext.</summary>
    internal class DrawingRenderContext : RenderContextBase
    {
        private readonly DrawingContext dc;
        private int clipCount;

        public DrawingRenderContext(DrawingContext dc)
        {
            this.dc = dc;
            RendersToScreen = true;
        }

        /// <summary>
        /// The aliased argument is ignored here, so every line is drawn anti-aliased. OxyPlot.Wpf's
        /// own render context draws aliased shapes with aliased edge mode.
        /// </summary>
        public override void DrawLine(IList<ScreenPoint> points, OxyColor stroke, double thickness, double[] dashArray, LineJoin lineJoin, bool aliased)
        {
            if (points.Count < 2 || !stroke.IsVisible() || thickness <= 0)
            {
                return;
            }

            dc.DrawGeometry(null, CreatePen(stroke, thickness, dashArray, lineJoin), CreateGeometry(points, false));
        }

        public override void DrawPolygon(IList<ScreenPoint> points, OxyColor fill, OxyColor stroke, double thickness, double[] dashArray, LineJoin lineJoin, bool aliased)
        {
            if (points.Count < 2)
            {
                return;
            }

            Brush brush = fill.IsVisible() ? CreateBrush(fill) : null;
            Pen pen = stroke.IsVisible() && thickness > 0 ? CreatePen(stroke, thickness, dashArray, lineJoin) : null;
            if (brush != null || pen != null)
            {
                dc.DrawGeometry(brush, pen, CreateGeometry(points, true));
            }
        }

        public override void DrawText(ScreenPoint p, string text, OxyColor fill, string fontFamily, double fontSize, double fontWeight, double rotate, HorizontalAlignment halign, VerticalAlignment valign, OxySize? maxSize)
        {
            if (string.IsNullOrEmpty(text) || !fill.IsVisible())
            {
                return;
            }

            FormattedText formatted = CreateText(text, fontFamily, fontSize, fontWeight, CreateBrush(fill));
            if (maxSize.HasValue)
            {
                formatted.MaxTextWidth = System.Math.Max(1, maxSize.Value.Width);
                formatted.MaxTextHeight = System.Math.Max(1, maxSize.Value.Height);
                formatted.Trimming = TextTrimming.CharacterEllipsis;
            }

            double dx = halign == HorizontalAlignment.Center ? -formatted.Width / 2 : halign == HorizontalAlignment.Right ? -formatted.Width : 0;
            double dy = valign == VerticalAlignment.Middle ? -formatted.Height / 2 : valign == VerticalAlignment.Bottom ? -formatted.Height : 0;
            bool isRotated = System.Math.Abs(rotate) > 1e-6;
            if (isRotated)
            {
                dc.PushTransform(new RotateTransform(rotate, p.X, p.Y));
            }

            dc.DrawText(formatted, new Point(p.X + dx, p.Y + dy));
            if (isRotated)
            {
                dc.Pop();
            }
        }

        public override OxySize MeasureText(string text, string fontFamily, double fontSize, double fontWeight)
        {
            if (string.IsNullOrEmpty(text))
            {
                return OxySize.Empty;
            }

            FormattedText formatted = CreateText(text, fontFamily, fontSize, fontWeight, Brushes.Black);
            return new OxySize(formatted.Width, formatted.Height);
        }

        public override bool SetClip(OxyRect clippingRect)
        {
            ResetClip();
            dc.PushClip(new RectangleGeometry(new Rect(clippingRect.Left, clippingRect.Top, System.Math.Max(0, clippingRect.Width), System.Math.Max(0, clippingRect.Height))));
            clipCount++;
            return true;
        }

        public override void ResetClip()
        {
            for (; clipCount > 0; clipCount--)
            {
                dc.Pop();
            }
        }

        private static FormattedText CreateText(string text, string fontFamily, double fontSize, double fontWeight, Brush brush)
        {
            var typeface = new Typeface(
                new FontFamily(string.IsNullOrEmpty(fontFamily) ? "Segoe UI" : fontFamily),
                FontStyles.Normal,
                FontWeight.FromOpenTypeWeight((int)System.Math.Max(1, System.Math.Min(999, fontWeight))),
                FontStretches.Normal);
            return new FormattedText(text, CultureInfo.CurrentCulture, FlowDirection.LeftToRight, typeface, fontSize > 0 ? fontSize : 12, brush, 1);
        }

        private static Brush CreateBrush(OxyColor color)
        {
            var brush = new SolidColorBrush(Color.FromArgb(color.A, color.R, color.G, color.B));
            brush.Freeze();
            return brush;
        }

        private static Pen CreatePen(OxyColor stroke, double thickness, double[] dashArray, LineJoin lineJoin)
        {
            var pen = new Pen(CreateBrush(stroke), thickness)
            {
                LineJoin = lineJoin == LineJoin.Round ? PenLineJoin.Round : lineJoin == LineJoin.Bevel ? PenLineJoin.Bevel : PenLineJoin.Miter,
            };
            if (dashArray != null && dashArray.Length > 0)
            {
                pen.DashStyle = new DashStyle(System.Linq.Enumerable.Select(dashArray, d => d / System.Math.Max(thickness, 1e-6)), 0);
            }

            pen.Freeze();
            return pen;
        }

        private static StreamGeometry CreateGeometry(IList<ScreenPoint> points, bool isClosed)
        {
            var geometry = new StreamGeometry();
            using (StreamGeometryContext context = geometry.Open())
            {
                context.BeginFigure(new Point(points[0].X, points[0].Y), isClosed, isClosed);
                for (int i = 1; i < points.Count; i++)
                {
                    context.LineTo(new Point(points[i].X, points[i].Y), true, false);
                }
            }

            geometry.Freeze();
            return geometry;
        }
    }
}
