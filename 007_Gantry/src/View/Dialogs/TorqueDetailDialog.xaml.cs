using Gantry.ViewModel.Dialogs;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Shapes;

namespace Gantry.View.Dialogs
{
    /// <summary>
    /// トルク詳細ダイアログ: the minimum-torque search of one adjustment row, torque over the Y2
    /// position. The plot is an OxyPlot model (axes bounded by the view model, one line series of
    /// the search items) drawn with plain WPF shapes.
    /// </summary>
    public partial class TorqueDetailDialog : Window
    {
        private const double Margin = 48;

        public TorqueDetailDialog()
        {
            InitializeComponent();
            Title = Properties.Resources.torquedetaildialogoxyLineSeries_1Title;

            var vm = DataContext as TorqueDetailDialogVm;
            if (vm != null)
            {
                vm.PropertyChanged += (s, e) => Draw();
            }
        }

        /// <summary>
        /// グラフのモデル
        /// </summary>
        public PlotModel PlotModel { get; private set; }

        /// <summary>
        /// Builds the plot model from the view model: X is the Y2 position, Y the torque.
        /// </summary>
        internal static PlotModel CreatePlotModel(TorqueDetailDialogVm vm)
        {
            var model = new PlotModel();
            model.Axes.Add(new LinearAxis { Position = AxisPosition.Bottom, Minimum = vm.MinAxisX, Maximum = vm.MaxAxisX, Title = Properties.Resources.torquedetaildialogoxyLineSeries_1DataFieldX });
            model.Axes.Add(new LinearAxis { Position = AxisPosition.Left, Minimum = vm.MinAxisY, Maximum = vm.MaxAxisY, Title = Properties.Resources.torquedetaildialogoxyLinearAxis_1Title, Unit = Properties.Resources.torquedetaildialogoxyLinearAxis_1Unit });
            var series = new LineSeries { Title = Properties.Resources.torquedetaildialogoxyLineSeries_1Title };
            if (vm.AdjustmentItem?.SearchItems != null)
            {
                series.Points.AddRange(vm.AdjustmentItem.SearchItems.OrderBy(x => x.PositionY2).Select(x => new DataPoint(x.PositionY2, x.Torque)));
            }
            model.Series.Add(series);
            return model;
        }

        private void PlotCanvas_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            Draw();
        }

        /// <summary>
        /// Draws the line series of the plot model into the canvas, scaled to its axes.
        /// </summary>
        private void Draw()
        {
            var vm = DataContext as TorqueDetailDialogVm;
            if (vm == null || plotCanvas == null)
            {
                return;
            }
            PlotModel = CreatePlotModel(vm);
            var axisX = PlotModel.Axes[0];
            var axisY = PlotModel.Axes[1];
            var series = (LineSeries)PlotModel.Series[0];
            seriesTitle.Text = series.Title;
            axisXTitle.Text = axisX.Title;
            axisYTitle.Text = string.IsNullOrEmpty(axisY.Unit) ? axisY.Title : axisY.Title + " [" + axisY.Unit + "]";

            plotCanvas.Children.Clear();
            double width = plotCanvas.ActualWidth - Margin, height = plotCanvas.ActualHeight - Margin;
            if (width <= 0 || height <= 0)
            {
                return;
            }
            // A flat range is widened by one so that a single point still lands inside.
            double spanX = axisX.Maximum - axisX.Minimum, spanY = axisY.Maximum - axisY.Minimum;
            if (spanX == 0) spanX = 1;
            if (spanY == 0) spanY = 1;
            Point ToScreen(DataPoint p) => new Point(Margin + (p.X - axisX.Minimum) / spanX * width, height - (p.Y - axisY.Minimum) / spanY * height);

            plotCanvas.Children.Add(new Polyline { Stroke = Brushes.Gray, Points = new PointCollection { new Point(Margin, 0), new Point(Margin, height), new Point(Margin + width, height) } });
            plotCanvas.Children.Add(new Polyline { Stroke = Brushes.Blue, StrokeThickness = 1.5, Points = new PointCollection(series.Points.Select(ToScreen)) });
            AddLabel(axisY.Maximum.ToString("0.#"), 0, 0);
            AddLabel(axisY.Minimum.ToString("0.#"), 0, height - 16);
            AddLabel(axisX.Minimum.ToString(), Margin, height + 2);
            AddLabel(axisX.Maximum.ToString(), Margin + width - 60, height + 2);
        }

        private void AddLabel(string text, double left, double top)
        {
            var label = new TextBlock { Text = text };
            Canvas.SetLeft(label, left);
            Canvas.SetTop(label, top);
            plotCanvas.Children.Add(label);
        }
    }
}
