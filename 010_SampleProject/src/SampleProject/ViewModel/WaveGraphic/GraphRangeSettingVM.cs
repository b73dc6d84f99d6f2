/*
 * Builds the editable X and Y display ranges of a measurement graph from its plot model, for use
 * in a dialog. The first axis becomes the single X item. Each later axis becomes a Y item whose
 * outer limits come from the item's data width (16-bit, otherwise 32-bit) and its scaling, both
 * looked up per amp product. The apply command checks the Y items and either reports the invalid
 * axis names or sets DialogResult and closes the window, after which callers read the item lists.
 */
using SolveRex.ViewModel;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using static SampleProject.Model.Device.Motor;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// Y軸表示範囲 設定画面を表すViewModel
    /// </summary>
    public class GraphRangeSettingVm : DialogVmBase
    {
        public GraphRangeSettingVm(WaveGraphicMeasurementGraphItem measurementGraphItem)
        {
            // With no axes the constructor exits before ApplyCommand is assigned, so the command
            // stays null and both lists stay empty.
            if (measurementGraphItem.PlotData.PlotModel.Axes.Count < 1)
            {
                return;
            }

            ApplyCommand = new DelegateCommand(ExecuteApplyCommand);

            Axis axisX = measurementGraphItem.PlotData.PlotModel.Axes[0];
            GraphRangeAxisXItemList.Add(
                    new GraphRangeItem((LinearAxis)axisX, axisX.AbsoluteMinimum, axisX.AbsoluteMaximum,
                    axisX.AbsoluteMinimum, axisX.AbsoluteMaximum)
            );

            // The current values are replaced with the displayed range truncated to int, for
            // example 12.7 becomes 12.
            GraphRangeAxisXItemList.Last().Maximum = (int)axisX.ActualMaximum;
            GraphRangeAxisXItemList.Last().Minimum = (int)axisX.ActualMinimum;

            foreach (var yAxis in measurementGraphItem.PlotData.PlotModel.Axes.Skip(1))
            {
                var yAxisSeries = measurementGraphItem.PlotData.PlotModel.Series.Where(x => ((LineSeries)x).YAxisKey == yAxis.Key);
                // A value of -1 means no size has been found yet, and if it stays -1 the 32-bit
                // limits are used.
                int minSize = -1;
                double scaling = 1;
                foreach (var series in yAxisSeries)
                {
                    var data = measurementGraphItem.GetData((string)series.Tag);
                    string productId = data?.AmpProductId ?? measurementGraphItem.Amp?.ProductNo;

                    /* ProductIdが判定できない場合はスケーリング1で描画する */
                    if (productId == null)
                    {
                        continue;
                    }

                    var item = WelvarexManager.Instance.GetWaveGraphItemDB(productId, MotorType.Basic)
                        .Where(x => WaveGraphItem.GetYAxisTag(x.Id, x.DisplayName) == (string)yAxis.Tag)
                        .FirstOrDefault();
                    // minSize only ever rises, and reaching 32 ends the loop before this series'
                    // scaling is taken. The scaling then comes from the last series visited before
                    // that point, or stays 1.
                    if (item.Size > minSize)
                    {
                        /* 最小の容量に合わせて目盛りを表示する */
                        minSize = item.Size;
                        if(minSize == 32)
                        {
                            /* 最小の容量でスケーリングされるため全容量の計算はスキップ */
                            break;
                        }
                    }
                    scaling = item.Scaling;
                }

                double max;
                double min;
                // For example, size 16 with scaling 0.1 gives max 3276.7 and min -3276.8.
                if (minSize == 16)
                {
                    max = 32_767 * scaling;
                    min = -32_768 * scaling;
                }
                else
                {
                    max = 2_147_483_647 * scaling;
                    min = -2_147_483_648 * scaling;
                }

                var minMax = measurementGraphItem.GetYAxisDefaultRange((string)yAxis.Tag);
                // The default range is widened by 1.35, so (-100, 200) becomes (-135, 270).
                double initMax = minMax.Item2 * 1.35f;
                double initMin = minMax.Item1 * 1.35f;
                if (!(yAxis is MultiLinearAxis))
                {
                    // Any Y axis that is not a MultiLinearAxis ends the whole constructor, so no
                    // axis after it gets an item.
                    return;
                }
                GraphRangeAxisYItemList.Add(
                    new GraphRangeItem((LinearAxis)yAxis, min, max,
                        initMin, initMax));
                // The initial values are the range currently shown, not the widened defaults.
                GraphRangeAxisYItemList.Last().SetInitValue(yAxis.ActualMinimum, yAxis.ActualMaximum);
            }
        }

        /// <summary>
        /// タイトル
        /// </summary>
        public string Title
        {
            get
            {
                return Properties.Resources.EditDisplayRange;
            }
        }

        /// <summary>
        /// ボタン押下状態
        /// </summary>
        public bool DialogResult
        {
            get;
            private set;
        } = false;

        /// <summary>
        /// X軸のグラフ設定
        /// </summary>
        public List<GraphRangeItem> GraphRangeAxisXItemList { get; } = new List<GraphRangeItem>();

        /// <summary>
        /// Y軸のグラフ設定
        /// </summary>
        public List<GraphRangeItem> GraphRangeAxisYItemList { get; } = new List<GraphRangeItem>();

        /// <summary>
        /// 適用ボタン
        /// </summary>
        public DelegateCommand ApplyCommand { get; }

        /// <summary>
        /// 適用処理
        /// </summary>
        private void ExecuteApplyCommand(object obj)
        {
            var messages = new List<string>();

            // Only Y items are validated, and each failing item is flagged so the view can mark
            // it.
            foreach (var item in GraphRangeAxisYItemList)
            {
                if (!item.Validate())
                {
                    messages.Add(item.AxisName);
                    item.IsValidateError = true;
                }
            }

            if (messages.Count > 0)
            {
                // This is null when no window is active. SingleOrDefault throws if more than one
                // window reports being active.
                var mainWindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Error, string.Format(Properties.Resources.MsgInvalidRangeSpecification, string.Join("\n", messages)), mainWindow);
                return;
            }
            /* 問題なく終了したためフラグを完了に */
            DialogResult = true;

            // DialogResult must be set before closing, because callers read it after the window is
            // gone.
            CloseDialogWindow.Invoke(this);
        }
    }
}
