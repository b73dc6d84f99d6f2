/*
 * A Shape that stores a center point, a brush and a Path as plain properties but draws nothing,
 * because its geometry is empty.
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Shapes;

namespace SolveRex.CustomControls
{
  public class CustomArc : Shape
  {
    public Point PathCenter { get; set; }
    public SolidColorBrush PathColor { get; set; }
    public Path PathData { get; set; }

    public CustomArc()
    {
    }

    protected override Geometry DefiningGeometry
    {
      get { return Geometry.Empty; }
    }
  }
}
