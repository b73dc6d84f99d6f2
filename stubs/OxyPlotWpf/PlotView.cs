// Stand-in for OxyPlot.Wpf.PlotView, which NuGet does not serve here. A plain WPF element: it
// attaches to its PlotModel, lets OxyPlot.Core lay the plot out and draws it through a
// DrawingContext (lines, polygons, text, clipping), and hands mouse presses, moves, releases and
// the wheel to the plot controller, so the model's own mouse events, pan and zoom work.
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://oxyplot.org/wpf", "OxyPlot.Wpf")]

namespace OxyPlot.Wpf
{
    /// <summary>Shows a PlotModel.</summary>
    public class PlotView : FrameworkElement, IPlotView
    {
        public static readonly DependencyProperty ModelProperty = DependencyProperty.Register(
            nameof(Model), typeof(PlotModel), typeof(PlotView), new PropertyMetadata(null, OnModelChanged));

        public static readonly DependencyProperty ControllerProperty = DependencyProperty.Register(
            nameof(Controller), typeof(IPlotController), typeof(PlotView), new PropertyMetadata(null));

        private readonly PlotController defaultController = new PlotController();
        private bool updateData = true;

        public PlotView()
        {
            ClipToBounds = true;
            Focusable = true;
        }

        /// <summary>The plot shown.</summary>
        public PlotModel Model
        {
            get => (PlotModel)GetValue(ModelProperty);
            set => SetValue(ModelProperty, value);
        }

        /// <summary>The mouse bindings (the default controller when not set).</summary>
        public IPlotController Controller
        {
            get => (IPlotController)GetValue(ControllerProperty);
            set => SetValue(ControllerProperty, value);
        }

        public PlotModel ActualModel => Model;

        Model IView.ActualModel => Model;

        public IController ActualController => Controller ?? defaultController;

        public OxyRect ClientArea => new OxyRect(0, 0, ActualWidth, ActualHeight);

        public void InvalidatePlot(bool updateData = true)
        {
            this.updateData |= updateData;
            if (Dispatcher.CheckAccess())
            {
                InvalidateVisual();
            }
            else
            {
                Dispatcher.BeginInvoke(new System.Action(InvalidateVisual));
            }
        }

        public void SetCursorType(CursorType cursorType)
        {
            Cursor = cursorType == CursorType.Pan ? Cursors.Hand : cursorType == CursorType.Default ? null : Cursors.Cross;
        }

        /// <summary>
        /// The tracker is shown only as the element's tooltip text. The library's PlotView shows a
        /// tracker control at the hit point instead.
        /// </summary>
        public void ShowTracker(TrackerHitResult trackerHitResult)
        {
            ToolTip = trackerHitResult?.Text;
        }

        public void HideTracker()
        {
            ToolTip = null;
        }

        /// <summary>
        /// Both zoom-rectangle methods do nothing here, so a rectangle zoom shows no rectangle
        /// while dragging. The library's PlotView draws one.
        /// </summary>
        public void ShowZoomRectangle(OxyRect rectangle)
        {
        }

        public void HideZoomRectangle()
        {
        }

        public void SetClipboardText(string text)
        {
            Clipboard.SetText(text);
        }

        protected override void OnRender(DrawingContext drawingContext)
        {
            base.OnRender(drawingContext);
            var model = (IPlotModel)Model;
            if (model == null || ActualWidth <= 0 || ActualHeight <= 0)
            {
                return;
            }

            model.Update(updateData);
            updateData = false;
            var context = new DrawingRenderContext(drawingContext);
            model.Render(context, ActualWidth, ActualHeight);
            context.ResetClip();
        }

        protected override void OnMouseDown(MouseButtonEventArgs e)
        {
            base.OnMouseDown(e);
            Focus();
            CaptureMouse();
            var args = new OxyMouseDownEventArgs
            {
                ChangedButton = ToOxy(e.ChangedButton),
                ClickCount = e.ClickCount,
                Position = Position(e),
                ModifierKeys = Modifiers(),
            };
            e.Handled = ActualController.HandleMouseDown(this, args);
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            e.Handled = ActualController.HandleMouseMove(this, new OxyMouseEventArgs { Position = Position(e), ModifierKeys = Modifiers() });
        }

        protected override void OnMouseUp(MouseButtonEventArgs e)
        {
            base.OnMouseUp(e);
            e.Handled = ActualController.HandleMouseUp(this, new OxyMouseEventArgs { Position = Position(e), ModifierKeys = Modifiers() });
            ReleaseMouseCapture();
        }

        protected override void OnMouseWheel(MouseWheelEventArgs e)
        {
            base.OnMouseWheel(e);
            e.Handled = ActualController.HandleMouseWheel(this, new OxyMouseWheelEventArgs { Delta = e.Delta, Position = Position(e), ModifierKeys = Modifiers() });
        }

        private static void OnModelChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var view = (PlotView)d;
            ((IPlotModel)e.OldValue)?.AttachPlotView(null);
            ((IPlotModel)e.NewValue)?.AttachPlotView(view);
            view.InvalidatePlot(true);
        }

        private ScreenPoint Position(MouseEventArgs e)
        {
            Point point = e.GetPosition(this);
            return new ScreenPoint(point.X, point.Y);
        }

        private static OxyMouseButton ToOxy(MouseButton button)
        {
            switch (button)
            {
                case MouseButton.Left: return OxyMouseButton.Left;
                case MouseButton.Middle: return OxyMouseButton.Middle;
                case MouseButton.Right: return OxyMouseButton.Right;
                case MouseButton.XButton1: return OxyMouseButton.XButton1;
                default: return OxyMouseButton.XButton2;
            }
        }

        private static OxyModifierKeys Modifiers()
        {
            var keys = OxyModifierKeys.None;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Shift) != 0) keys |= OxyModifierKeys.Shift;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Control) != 0) keys |= OxyModifierKeys.Control;
            if ((Keyboard.Modifiers & System.Windows.Input.ModifierKeys.Alt) != 0) keys |= OxyModifierKeys.Alt;
            return keys;
        }
    }
}
