/*
 * Builds an OxyPlot chart with one bottom X axis and any number of left Y axes up to a limit,
 * where each Y axis is found by its string tag and line series are tied to a Y axis through its
 * Key. Init must run first: it creates the PlotModel, adds the X axis before any Y axis, creates
 * cursors and hooks the three mouse handlers. Y axes, lines and trigger annotations are then added
 * or removed by tag, and the inherited AxisYCount and WaveCount are recomputed after each change.
 * A left drag pans the X axis or steps a Y axis, chosen by IsMouseDownAxisX and MouseDownAxisY,
 * and mouse up applies a rectangle zoom to every zoom-enabled axis when rectangle selection is
 * flagged.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using System.Windows;
using System.Windows.Media;
using SampleProject.Utility;
using SampleProject.ViewModel.Common;
using OxyPlot.Annotations;

namespace SampleProject.ViewModel.WaveGraphic
{
    public class WaveGraphicPlot : CommonP7Plot
    {

        // XAXISタグ
        public const string XAxisTag = "XAxis";

        /// <summary>
        /// Raised from the AxisXChanged override after the base handling, passing this plot.
        /// </summary>
        public event UpdateAxisXChangeEvent UpdateAxisXChangeEventHandler;
        /// <summary>
        /// Raised with no arguments from the AxisYChanged override, which every Y axis added by
        /// AddAxisY is subscribed to.
        /// </summary>
        public event UpdateAxisYChangeEvent UpdateAxisYChangeEventHandler; 

        //最大限のY軸数
        private readonly int maxYAxis;

        // カーソル2：読み取り専用
        private bool isCursol2ReadOnly;

        /// <summary>
        /// Net count of vertical move events during a Y drag; it is reset on mouse up and whenever
        /// it reaches plus or minus yAxsisMoveCountLimit.
        /// </summary>
        private int moveCount;

        //マウスドラッグ中かどうか
        bool isPaning;
        /// <summary>
        /// Last mouse position in screen pixels, truncated to int; set on mouse down, advanced
        /// during drags and used as the rectangle start on mouse up.
        /// </summary>
        private int mouseX;
        private int mouseY;

        /// <summary>
        /// Ten net single-direction move events produce one Y pan step, which slows Y panning
        /// compared with the mouse.
        /// </summary>
        private readonly int yAxsisMoveCountLimit = 10;

        private bool isRectSelecting;

        /// <summary>
        /// maxYAxis caps how many Y axes AddAxisY will create; the other flags are kept or passed
        /// to the base class.
        /// </summary>
        public WaveGraphicPlot(int maxYAxis, bool isCursol2ReadOnly, bool isUseRefWave) : base(isUseRefWave)
        {
            this.maxYAxis = maxYAxis;
            this.isCursol2ReadOnly = isCursol2ReadOnly;
        }

        /// <summary>
        /// When non-null and IsMouseDownAxisX is false, a left drag pans this axis in steps.
        /// </summary>
        public Axis MouseDownAxisY
        {
            get;
            set;
        }

        /// <summary>
        /// Takes precedence over MouseDownAxisY during a drag.
        /// </summary>
        public bool IsMouseDownAxisX
        {
            get;
            set;
        }

        /// <summary>
        /// Replaces any previous PlotModel, so axes, series and annotations from earlier calls are
        /// dropped; every other method dereferences PlotModel and needs this to have run.
        /// </summary>
        public void Init()
        {
            // グラフ設定
            PlotModel = new PlotModelForPreventException
            {
                LegendPosition = LegendPosition.BottomRight,
                LegendOrientation = LegendOrientation.Horizontal,
                LegendPlacement = LegendPlacement.Outside,
                PlotAreaBorderThickness = new OxyThickness(0, 1, 1, 1),
            };

            //X軸を作る
            CreateAxisAndLine();

            //カーソル作成
            CreateCursor();

            //マウスイベント
            PlotModel.MouseDown += GraphMouseDown;
            PlotModel.MouseMove += GraphMouseMove;
            PlotModel.MouseUp += GraphMouseUp;
        }

        public MultiLinearAxis GetAxisY(string tag)
        {
            // The X axis is excluded even if a caller passes its tag; returns null when no axis
            // matches.
            return (MultiLinearAxis)PlotModel.Axes.Where(x => (string)x.Tag == tag && (string)x.Tag != XAxisTag).FirstOrDefault();
        }

        public MultiLinearAxis AddAxisY(string yAxisTag, OxyColor color)
        {

            // An existing tag returns the existing axis unchanged, so a new color passed here is
            // ignored.
            var axisY = GetAxisY(yAxisTag);
            if (axisY != null)
            {
                return axisY;
            }

            //若い番号のタグがなくなった場合、次に使用するのは若い番号がいいので、Axesの個数で探す。
            int tag = PlotModel.Axes.Count - 1;
            // Tag is the number of axes besides the X axis; for example X plus two Y axes gives 2,
            // and with maxYAxis 2 no third axis is created.
            if (tag >= maxYAxis)
            {
                return null;
            }

            //最初の軸の場合だけ、Majorグリッドがないと表示上まずい
            LineStyle majorGridStyle = LineStyle.None;
            // Only the first Y axis draws major grid lines, so several Y axes don't overlay
            // different grids.
            if (tag == 0)
            {
                majorGridStyle = LineStyle.Solid;
            }
            else
            {
                majorGridStyle = LineStyle.None;
            }

            //軸が重なるのを防ぐためにtagの値を使ってPositionTierを作る。
            int positionTierMajor;
            if (tag == 0)
            {
                positionTierMajor = 0;
            }
            else
            {
                // Each new axis sits one tier beyond the last axis: the first gets tier 6 and Key
                // "Y0", the next 6-5=1 gives tier 7 and "Y1", then 7-5=2 gives tier 8 and "Y2";
                // after deleting "Y1" the next gets 8-5=3, so keys stay distinct.
                positionTierMajor = PlotModel.Axes.Last().PositionTier - 5;
            }

            axisY =
                new MultiLinearAxis
                {
                    #region axisyのプロパティ

                    Position = AxisPosition.Left,
                    MinorGridlineStyle = LineStyle.None,
                    MajorGridlineStyle = majorGridStyle,
                    MajorGridlineColor = OxyColor.FromRgb(228, 228, 228),


                    TextColor = color,
                    TitleColor = color,
                    AxislineColor = color,
                    TicklineColor = color,
                    MinorGridlineThickness = 0,
                    MajorGridlineThickness = 1,
                    AxislineStyle = LineStyle.Solid,
                    FontSize = 12,

                    Key = "Y" + positionTierMajor.ToString(),
                    Tag = yAxisTag,
                    #endregion axisyのプロパティ

                    PositionTier = 6 + positionTierMajor,
                };


            ((Axis)axisY).LabelFormatter = (double y) => Math.Abs(y % 1) == 0 ? y.ToString("0") : y.ToString("0.00");

            // Unsubscribed in DeleteYAxis so a removed axis stops raising Y change notifications.
            axisY.AxisChanged += this.AxisYChanged;

            PlotModel.Axes.Add(axisY);

            // Every axis except one, the X axis, counts as a Y axis.
            AxisYCount = this.PlotModel.Axes.Count - 1;

            return axisY;
        }

        // Yの軸の名称と色を変更。変更できないのは、軸数、並び順。
        public bool UpdateAxisY(string yAxisTag, OxyColor color)
        {
            // Only the four color properties change; returns false when no Y axis has the tag.
            var axisY = GetAxisY(yAxisTag);
            if (axisY == null)
            {
                return false;
            }
            axisY.TextColor = color;
            axisY.TitleColor = color;
            axisY.AxislineColor = color;
            axisY.TicklineColor = color;
            return true;
        }

        // YAxisの削除
        public void DeleteYAxis(string yAxisTag)
        {

            MultiLinearAxis axisY = GetAxisY(yAxisTag);
            if (axisY == null)
            {
                return;
            }
            //その軸に紐づくシリーズを削除する。
            var targetSeries = PlotModel.Series.Where(x => x is LineSeries && ((LineSeries)x).YAxisKey == axisY.Key).ToList();
            for (int i = targetSeries.Count - 1; i >= 0; i--)
            {
                PlotModel.Series.Remove(targetSeries[i]);
            }

            //軸線自体を削除
            axisY.AxisChanged -= this.AxisYChanged;
            PlotModel.Axes.Remove(axisY);

            AxisYCount = this.PlotModel.Axes.Count - 1;


            //残った軸上の一番最後の軸でMajorグリッドを表示させる。
            var lastAxisY = (LinearAxis)GetAxisY(0);
            if (lastAxisY != null)
            {
                lastAxisY.MajorGridlineStyle = LineStyle.Solid;
            }

            //カーソル値を更新
            this.UpdateCursolValues();
        }

        /// <summary>
        /// Sets the major step to a tenth of the shown range, e.g. actual range 0..50 gives step 5;
        /// if that is zero by DoubleValueUtility.EqualsValue it falls back to the configured
        /// Minimum..Maximum, and then to 1.
        /// </summary>
        public override void UpdateYStepRange(LinearAxis axis)
        {
            double range;
            range = (axis.ActualMaximum - axis.ActualMinimum) / 10;
            if (DoubleValueUtility.EqualsValue(range, 0))
            {
                range = (axis.Maximum - axis.Minimum) / 10;
                if (DoubleValueUtility.EqualsValue(range, 0))
                {
                    //デフォルト
                    range = 1;
                }
            }
            axis.MajorStep = range;
        }

        // 折れ線の取得
        public LineSeries GetLine(string yAxisTag, string lineTag)
        {
            MultiLinearAxis axisY = GetAxisY(yAxisTag);
            if (axisY == null)
            {
                return null;
            }
            // A line matches only if both its tag and its axis Key match, so the same line tag can
            // exist on several Y axes.
            return (LineSeries)PlotModel.Series.Where(x => x is LineSeries && (string)x.Tag == lineTag && ((LineSeries)x).YAxisKey == axisY.Key).FirstOrDefault();
        }

        // 折れ線の追加
        public LineSeries AddLine(string yAxisTag, string lineTag, OxyColor color, bool isBold)
        {
            // 重複チェック

            var line = GetLine(yAxisTag, lineTag);
            // A duplicate returns the existing line as it is; its color and thickness are not
            // updated.
            if (line != null)
            {
                return line;
            }

            // 指定されたYAxisTagのAxisがなければ終了
            MultiLinearAxis axisY = GetAxisY(yAxisTag);
            if (axisY == null)
            {
                return null;
            }

            //折れ線を作る
            line = new LineSeries
            {
                YAxisKey = axisY.Key,
                Color = color,
                StrokeThickness = isBold ? 3 : 1,
                CanTrackerInterpolatePoints = false,
                Tag = lineTag
            };

            PlotModel.Series.Add(line);

            // WaveCount counts every series in the model, not only lines.
            WaveCount = this.PlotModel.Series.Count;

            return line;
        }

        // 折れ線の削除
        public void DeleteLine(string yAxisTag, string lineTag)
        {
            var target = GetLine(yAxisTag, lineTag);
            if (target == null)
            {
                return;
            }

            PlotModel.Series.Remove(target);

            WaveCount = this.PlotModel.Series.Count;

            this.UpdateCursolValues();
        }

        // 折れ線の全削除
        public void DeleteAllLine()
        {
            PlotModel.Series.Clear();
            WaveCount = 0;
        }

        /// <summary>
        /// Estimates the pixel width the Y axes need: for every LinearAxis after the first one
        /// (taken to be the X axis), it adds the title text height, the width of the longer end
        /// tick label and a fixed 20, then rounds the total up.
        /// </summary>
        public double GetAxisYAreaWidth()
        {
            double areaWidth = 0;
            //XAxisを除いたものを足す
            foreach (var axis in PlotModel.Axes.OfType<LinearAxis>().Skip(1))
            {
                var titleSize = new FormattedText(
                    axis.Title ?? string.Empty,
                    PlotModel.ActualCulture,
                    FlowDirection.LeftToRight,
                    new Typeface(PlotModel.DefaultFont),
                    PlotModel.DefaultFontSize,
                    Brushes.Black,
                    1
                    );
                // End ticks are the first and last multiples of MajorStep inside the actual range;
                // for 3..123 with step 10 they are "10" and "120", and the longer "120" is
                // measured with the model's default font at 1 pixel per DIP.
                string minString = (Math.Ceiling(axis.ActualMinimum / axis.MajorStep) * axis.MajorStep).ToString();
                string maxString = (Math.Floor(axis.ActualMaximum / axis.MajorStep) * axis.MajorStep).ToString();
                var valueView = new FormattedText(
                    minString.Length > maxString.Length ? minString : maxString,
                    PlotModel.ActualCulture,
                    FlowDirection.LeftToRight,
                    new Typeface(PlotModel.DefaultFont),
                    PlotModel.DefaultFontSize,
                    Brushes.Black,
                    1
                    );
                int valueLineWidth = 20; // 値の幅
                areaWidth = areaWidth + titleSize.Height + valueView.Width + valueLineWidth;
            }

            return Math.Ceiling(areaWidth);
        }

        public void AddTriggerLine(double x)
        {
            // Tags follow the annotation count minus two; with two annotations already present,
            // the first trigger is "Trigger0" and the next "Trigger1".
            var triggerLineTag = PlotModel.Annotations.Count - 2;
            LineAnnotation tmp = new LineAnnotation
            {
                StrokeThickness = 2,
                LineStyle = LineStyle.Dot,
                Type = LineAnnotationType.Vertical,
                ClipByYAxis = false,
                Color = OxyColor.FromRgb(0, 0, 0),
                Tag = "Trigger" + triggerLineTag,
                X = x
            };
            PlotModel.Annotations.Add(tmp);
        }

        public void RemoveAllTriggerLine()
        {
            // Any annotation whose tag contains "Trigger" is removed; the ToList copy lets the
            // collection change during the loop.
            foreach (var item in PlotModel.Annotations.Where(x => x.Tag.ToString().Contains("Trigger")).ToList())
            {
                PlotModel.Annotations.Remove(item);
            }
        }

        //---------------------------------------------
        // マウス操作
        //---------------------------------------------
        #region mouseEvents

        protected override void GraphMouseDown(object sender, OxyPlot.OxyMouseDownEventArgs e)
        {
            // Only a plain left press starts a drag; other buttons and Ctrl+left leave isPaning
            // false, so mouse moves are ignored.
            if (e.ChangedButton != OxyMouseButton.Left)
            {
                return;
            }

            if (e.IsControlDown)
            {
                return;
            }

            mouseX = (int)e.Position.X;
            mouseY = (int)e.Position.Y;

            isPaning = true;
        }

        protected override void GraphMouseMove(object sender, OxyPlot.OxyMouseEventArgs e)
        {
            if (!isPaning)
            {
                return;
            }

            // X panning wins when both the X flag and a Y axis are set.
            if (IsMouseDownAxisX)
            {
                MoveAxisX(e);
                return;
            }

            //X軸かY軸にリサイズを限定する。
            if (MouseDownAxisY != null)
            {
                MoveAxisY(e);
                return;
            }
        }

        protected override void AxisXChanged(object sender, AxisChangedEventArgs e)
        {
            base.AxisXChanged(sender, e);
            // Listeners are notified only when at least one is attached.
            UpdateAxisXChangeEventHandler?.Invoke(this);
        }

        protected override void AxisYChanged(object sender, AxisChangedEventArgs e)
        {
            base.AxisYChanged(sender, e);
            UpdateAxisYChangeEventHandler?.Invoke();
        }

        // ドラッグ終了イベント
        protected override void GraphMouseUp(object sender, OxyPlot.OxyMouseEventArgs e)
        {
            // Any button release ends the drag and drops a partly counted Y step.
            this.isPaning = false;
            this.moveCount = 0;
            if (isRectSelecting)
            {
                isRectSelecting = false;
                //X軸
                LinearAxis xAxis = (LinearAxis)GetAxisX();
                if (xAxis != null && xAxis.IsZoomEnabled)
                {
                    //マウスの位置をデータの値に直す
                    DataPoint startPoint = xAxis.InverseTransform(mouseX, mouseY, xAxis);
                    DataPoint endPoint = xAxis.InverseTransform(e.Position.X, e.Position.Y, xAxis);
                    if (startPoint.X < endPoint.X)
                    {
                        xAxis.Zoom(startPoint.X, endPoint.X);
                    }
                    else
                    {
                        xAxis.Zoom(endPoint.X, startPoint.X);
                    }
                }

                //Y軸は0番目が時間軸なので1から開始
                for (int i = 1; i < PlotModel.Axes.Count; i++)
                {
                    // Every axis from index 1 on is zoomed, each converting the screen point along
                    // its own direction and using only Y.
                    if (PlotModel.Axes[i].IsZoomEnabled)
                    {
                        DataPoint startPoint = PlotModel.Axes[i].InverseTransform(mouseX, mouseY, PlotModel.Axes[i]);
                        DataPoint endPoint = PlotModel.Axes[i].InverseTransform(e.Position.X, e.Position.Y, PlotModel.Axes[i]);
                        if (startPoint.Y < endPoint.Y)
                        {
                            PlotModel.Axes[i].Zoom(startPoint.Y, endPoint.Y);
                        }
                        else
                        {
                            PlotModel.Axes[i].Zoom(endPoint.Y, startPoint.Y);
                        }
                    }

                }
                // A single redraw is requested after all axes have been zoomed.
                PlotModel.InvalidatePlot(true);
            }
        }
        #endregion mouseEvents

        /// <summary>
        /// Y軸拡大
        /// </summary>
        /// <param name="e"></param>
        void MoveAxisY(OxyMouseEventArgs e)
        {
            // The step is computed before the stored position is updated, because
            // GetYAxisMoveCount compares the new position against the old mouseY; updating first
            // would always yield zero.
            var moveCount = GetYAxisMoveCount(e.Position.Y);
            mouseX = (int)e.Position.X;
            mouseY = (int)e.Position.Y;
            if (moveCount == 0)
            {
                return;
            }
            var axisY = MouseDownAxisY as MultiLinearAxis;
            if (axisY != null)
            {
                // Passes plus or minus one to the axis's integer Pan overload.
                axisY.Pan(moveCount);
            }
            this.PlotModel.InvalidatePlot(true);
        }

        void MoveAxisX(OxyMouseEventArgs e)
        {
            // Pans from the previous to the current screen point, then stores the current point so
            // the next move pans only by the new delta.
            var plotPreMouse = new ScreenPoint(mouseX, mouseY);

            var axis = this.GetAxisX();
            if (axis == null)
            {
                return;
            }

            // 実際の移動
            axis.Pan(plotPreMouse, e.Position);
            mouseX = (int)e.Position.X;
            mouseY = (int)e.Position.Y;
            this.PlotModel.InvalidatePlot(true);

            var multiAxis = axis as MultiLinearAxis;
            if (multiAxis != null)
            {
                // MultiLinearAxis instances also get ZoomPanResetEventFire called after the redraw
                // request.
                multiAxis.ZoomPanResetEventFire();
            }
        }

        int GetYAxisMoveCount(double mousePosition)
        {
            // Each move event adds 1 if the pointer is lower, subtracts 1 if higher, whatever the
            // pixel distance; at count 9 one more downward move reaches 10, returns 1 and resets
            // to 0.
            moveCount += mouseY == (int)mousePosition ? 0 : (mouseY < (int)mousePosition ? 1 : -1);
            if (moveCount >= yAxsisMoveCountLimit)
            {
                this.moveCount = 0;
                return 1;
            }
            else if (moveCount <= yAxsisMoveCountLimit * -1)
            {
                this.moveCount = 0;
                return -1;
            }
            return 0;
        }

        /// <summary>
        /// X軸を作る
        /// </summary>
        private void CreateAxisAndLine()
        {
            var axes = this.PlotModel.Axes;

            #region X軸
            // Minimum and AbsoluteMinimum of 0 keep panning and zooming from showing negative X;
            // the fixed step is 200 for both major and minor ticks; XAxisTag keeps GetAxisY from
            // returning this axis.
            axes.Add(
                new MultiLinearAxis
                {
                    #region X軸のプロパティ
                    Position = AxisPosition.Bottom,
                    MinorGridlineStyle = LineStyle.Solid,
                    MajorGridlineStyle = LineStyle.Solid,
                    MajorGridlineColor = OxyColor.FromRgb(228, 228, 228),
                    MajorGridlineThickness = 1,
                    MinorGridlineThickness = 1,
                    FontSize = 12,
                    MajorStep = 200,
                    MinorStep = 200,
                    Minimum = 0,
                    AbsoluteMinimum = 0,
                    StringFormat = "0",
                    Tag = XAxisTag
                    #endregion X軸のプロパティ
                }
                );
            // Last() is the axis just added, so the X change handler is attached to the X axis
            // only.
            this.PlotModel.Axes.Last().AxisChanged += this.AxisXChanged;
            #endregion X軸
        }


    }
}
