/*
 * Shows a scaled, semi-transparent bitmap copy of an element on its adorner layer and places it
 * where Position says. The constructor takes the snapshot once, so later changes to the element do
 * not alter the ghost. Setting Position asks the layer to update, and the layer then calls
 * GetDesiredTransform to move the ghost. Measure and arrange only give the single ghost child its
 * own scaled size.
 */
using System;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Media;
using System.Windows.Media.Imaging;
using System.Windows.Shapes;

namespace SolveRex.View.Adorners
{
    /// <summary>
    /// ドラッグ中の要素の写し（ゴースト）を表示するアドーナー。
    /// Position はアドーナーレイヤー上の座標で、isTopLeft が true なら左上、false なら中心を表します。
    /// </summary>
    public class DragAdorner : Adorner
    {
        private readonly Rectangle ghost;
        private readonly bool isTopLeft;
        private Point position;

        /// <summary>
        /// 要素の現在の見た目を写し取って、scale 倍・opacity の不透明度で表示します。
        /// </summary>
        public DragAdorner(UIElement adornedElement, double scale, double opacity, bool isTopLeft)
            : base(adornedElement)
        {
            this.isTopLeft = isTopLeft;
            // Without this, the ghost under the pointer would take the hit tests meant for drop
            // targets beneath it.
            this.IsHitTestVisible = false;

            Size size = adornedElement.RenderSize;
            // The ghost is sized by scale, e.g. a 100×50 element at scale 0.8 gives an 80×40
            // ghost, and the snapshot brush is stretched over it.
            this.ghost = new Rectangle
            {
                Width = size.Width * scale,
                Height = size.Height * scale,
                Opacity = opacity,
                Fill = Snapshot(adornedElement, size),
            };
            this.AddVisualChild(this.ghost);
        }

        /// <summary>
        /// ゴーストの表示位置を取得または設定します
        /// </summary>
        public Point Position
        {
            get { return this.position; }
            set
            {
                // Storing the value moves nothing by itself; the layer Update that follows makes
                // the layer re-query GetDesiredTransform. Before the adorner is in a layer, only
                // the value is stored.
                this.position = value;
                (this.Parent as AdornerLayer)?.Update(this.AdornedElement);
            }
        }

        protected override int VisualChildrenCount => 1;

        protected override Visual GetVisualChild(int index) => this.ghost;

        protected override Size MeasureOverride(Size constraint)
        {
            this.ghost.Measure(constraint);
            return new Size(this.ghost.Width, this.ghost.Height);
        }

        protected override Size ArrangeOverride(Size finalSize)
        {
            this.ghost.Arrange(new Rect(new Size(this.ghost.Width, this.ghost.Height)));
            return new Size(this.ghost.Width, this.ghost.Height);
        }

        /// <summary>
        /// 要素の位置に関わらず、Position だけでレイヤー上の位置を決めます
        /// </summary>
        public override GeneralTransform GetDesiredTransform(GeneralTransform transform)
        {
            // e.g. an 80×40 ghost in centre mode at (200, 100) is drawn from (160, 80); the
            // element's own transform passed in is ignored.
            double x = this.position.X;
            double y = this.position.Y;
            if (!this.isTopLeft)
            {
                x -= this.ghost.Width / 2;
                y -= this.ghost.Height / 2;
            }

            return new TranslateTransform(x, y);
        }

        /// <summary>
        /// 呼び出し時点の見た目を画像にします（元の要素を後で透明にしても写しは残ります）
        /// </summary>
        private static Brush Snapshot(UIElement element, Size size)
        {
            // Sizes are rounded up so a fractional edge keeps its last pixel, e.g. 100.4 gives
            // 101; at 96 DPI one pixel equals one device-independent unit.
            int width = (int)Math.Ceiling(size.Width);
            int height = (int)Math.Ceiling(size.Height);
            if (width <= 0 || height <= 0)
            {
                return Brushes.Transparent;
            }

            var bitmap = new RenderTargetBitmap(width, height, 96, 96, PixelFormats.Pbgra32);
            var visual = new DrawingVisual();
            using (DrawingContext context = visual.RenderOpen())
            {
                context.DrawRectangle(new VisualBrush(element), null, new Rect(size));
            }

            bitmap.Render(visual);
            return new ImageBrush(bitmap);
        }
    }
}
