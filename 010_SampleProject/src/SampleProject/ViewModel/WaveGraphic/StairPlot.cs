/*
 * Draws stacked two-level digital waveforms on an OxyPlot model. Each wave takes two category
 * steps on a left CategoryAxis: series index 0 is drawn in the top band and the last series in the
 * bottom band. The axis labels are indexed from the bottom, and each band has an empty even slot
 * followed by an odd slot that holds the wave title. While there are fewer than minLines waves,
 * the axis stays at minLines bands and the waves fill it from the top; from minLines waves on, the
 * axis grows by two steps per wave. AddLine and DeleteLine shift the existing points by ±2 and
 * rewrite the labels so that points already placed by AddDigitalPoint stay in their bands. Init
 * must run before any other member that touches PlotModel, and the two cursors are clamped to the
 * X data range.
 */
namespace SampleProject.ViewModel.WaveGraphic
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows;
    using System.Windows.Input;
    using OxyPlot;
    using OxyPlot.Annotations;
    using OxyPlot.Axes;
    using OxyPlot.Series;
    using SampleProject.ViewModel.Common;

    public class StairPlot : CommonP7Plot
    {
        /// <summary>波形段数の最小値</summary>
        private readonly int minLines;

        /// <summary>波形段数の最大値</summary>
        private readonly int maxLines;

        /// <summary>カーソル１位置</summary>
        private double cursol1X;

        /// <summary>カーソル２位置</summary>
        private double cursol2X;

        /// <summary>X軸データ表示/非表示</summary>
        private bool isVisibleXAxis;

        /// <summary>
        /// minLines sets how many bands are always reserved on the Y axis, and maxLines caps how
        /// many series AddLine will accept.
        /// </summary>
        public StairPlot(int minLines, int maxLines)
            : base(false)
        {
            this.PlotController = new PlotController();
            // Removing every default binding stops OxyPlot's built-in pan and zoom from acting, so
            // mouse interaction comes only from the PlotModel handlers that Init attaches.
            this.PlotController.UnbindAll();
            this.minLines = minLines;
            this.maxLines = maxLines;
        }

        /// <summary>ズームアウト・初期表示時に呼ばれるメソッドを宣言</summary>
        public event UpdateAxisXChangeEvent UpdateAxisXChangeEventHandler;

        /// <summary>
        /// Gets グラフマウス操作クラス
        /// </summary>
        public PlotController PlotController { get; set; }

        /// <summary>
        /// Gets or sets カーソル1位置
        /// </summary>
        public override double Cursol1X
        {
            get
            {
                return this.cursol1X;
            }

            // Guards against repeated values, clamps the value to the range 0 to GetXMax(), moves
            // the vertical line annotation when line cursors are enabled, then notifies, redraws
            // and raises UpdateCursorPositionEvent.
            set
            {
                // 値が変わらない場合は処理終了
                if (IsNearEqual(value, this.cursol1X))
                {
                    return;
                }

                // 波形データ未存在のときは処理しない
                if (!(this.PlotModel.Series.FirstOrDefault() is LineSeries) && this.GetAxisX() == null)
                {
                    // Bails out only when the first series is not a LineSeries and GetAxisX() also
                    // returns null.
                    return;
                }

                // For example, with GetXMax() = 1000, a value of 1200 is stored as 1000 and a
                // value of -5 is stored as 0.
                var maxSize = this.GetXMax();

                if (value >= maxSize)
                {
                    this.cursol1X = maxSize;
                }
                else if (value <= 0)
                {
                    // 0より小さい場合は0に設定する
                    this.cursol1X = 0;
                }
                else
                {
                    this.cursol1X = value;
                }

                // 縦線カーソルに反映をする
                if (this.IsCheckedLineCursol)
                {
                    // The annotation is only moved while line cursors are checked; the stored
                    // position is updated either way.
                    this.LineAnnotation1.X = this.cursol1X;
                }

                this.OnPropertyChanged(() => this.Cursol1X);
                // Passing true makes OxyPlot re-read the series data before the cursor change is
                // drawn.
                this.PlotModel.InvalidatePlot(true);

                // カーソル表示更新
                this.UpdateCursorPositionEvent?.Invoke();
            }
        }

        /// <summary>
        /// Gets or sets カーソル2位置
        /// </summary>
        public override double Cursol2X
        {
            get
            {
                return this.cursol2X;
            }

            // Follows the same steps as Cursol1X, but for the second cursor and LineAnnotation2.
            set
            {
                // 値が変わらない場合は処理終了
                if (IsNearEqual(value, this.cursol2X))
                {
                    return;
                }

                // 波形データ未存在のときは処理しない
                if (!(this.PlotModel.Series.FirstOrDefault() is LineSeries) && this.GetAxisX() == null)
                {
                    return;
                }

                var maxSize = this.GetXMax();

                if (value >= maxSize)
                {
                    this.cursol2X = maxSize;
                }
                else if (value <= 0)
                {
                    // 0より小さい場合は0に設定する
                    this.cursol2X = 0;
                }
                else
                {
                    this.cursol2X = value;
                }

                // 縦線カーソルに反映をする
                if (this.IsCheckedLineCursol)
                {
                    this.LineAnnotation2.X = this.cursol2X;
                }

                this.OnPropertyChanged(() => this.Cursol2X);
                this.PlotModel.InvalidatePlot(true);

                // カーソル表示カーソル追従
                this.UpdateCursorPositionEvent?.Invoke();
            }
        }

        /// <summary>
        /// Gets or sets 値X軸データ表示/非表示切り替え
        /// </summary>
        public bool IsVisibleXAxis
        {
            get
            {
                return this.isVisibleXAxis;
            }

            set
            {
                if (this.isVisibleXAxis == value)
                {
                    return;
                }

                this.isVisibleXAxis = value;

                // Switches between opaque black and fully transparent text, so the axis line and
                // gridlines stay visible while the numbers and title are hidden. This matches the
                // transparent colors the X axis starts with in CreateAxisAndLine, and GetAxisX()
                // must already return an axis, which means Init has run.
                var color = this.isVisibleXAxis ? OxyColor.FromAColor(byte.MaxValue, OxyColor.FromRgb(0x00, 0x00, 0x00)) : OxyColor.FromArgb(0, 0, 0, 0);
                var axis = this.GetAxisX();
                axis.TextColor = color;
                axis.TitleColor = color;
            }
        }

        /// <summary>
        /// Replaces any previous model, builds the axes and cursors on the new model, and hooks the
        /// mouse events; the axes must exist before CreateCursor and before any line is added.
        /// </summary>
        public void Init()
        {
            this.PlotModel = new PlotModelForPreventException
            {
                LegendPosition = OxyPlot.LegendPosition.BottomRight,
                LegendOrientation = OxyPlot.LegendOrientation.Horizontal,
                LegendPlacement = OxyPlot.LegendPlacement.Outside
            };

            this.CreateAxisAndLine();
            this.CreateCursor();

            // Mouse handling is attached to the model itself because the PlotController was
            // emptied in the constructor.
            this.PlotModel.MouseDown += this.GraphMouseDown;
            this.PlotModel.MouseMove += this.GraphMouseMove;
            this.PlotModel.MouseUp += this.GraphMouseUp;
        }

        public LineSeries GetLine(string lineTag)
        {
            var axis = this.GetAxisY(0);
            if (axis == null)
            {
                return null;
            }

            // Both the tag and the Y axis key must match, so a series bound to another axis is
            // never returned even if its tag matches.
            return (LineSeries)this.PlotModel.Series.Where(x => x is LineSeries && (string)x.Tag == lineTag && ((LineSeries)x).YAxisKey == axis.Key).FirstOrDefault();
        }

        /// <summary>軸にラベル名と開始終了ラインを作る。既にタグが存在する場合はそのラインを返す</summary>
        /// <param name="lineTag">ラインに振るタグ</param>
        /// <param name="title">軸ラベルの名称</param>
        /// <param name="color">ラインの色（プロット点等は見栄え軸の濃さに合わせる）</param>
        /// <param name="isBold">太線で表示するか</param>
        /// <param name="insertPos">格納先</param>
        /// <returns>追加したライン</returns>
        public LineSeries AddLine(string lineTag, string title, OxyColor color, bool isBold, int insertPos)
        {
            // An existing tag returns the existing series unchanged, so repeated calls do not add
            // duplicates.
            var line = this.GetLine(lineTag);
            if (line != null)
            {
                return line;
            }

            var axis = (CategoryAxis)this.GetAxisY(0);
            if (axis == null)
            {
                return null;
            }

            // The limit counts every series in the model.
            if (this.PlotModel.Series.Count >= this.maxLines)
            {
                return null;
            }

            // ラベル、波形とも末尾から位置を合わせるため、追加すべき位置を指定して挿入する

            // 最小波形数を作っているときは、描画領域を増やさず挿入するごとに隙間無く充填する
            if (this.WaveCount >= this.minLines)
            {
                // ラベルを挿入するため、挿入位置までの波形を上にシフトする
                for (var i = 0; i < insertPos; i++)
                {
                    // In this branch the axis grows by one band, so series above the insert point
                    // move up by 2 to stay at the top. For example, with 4 waves and insertPos 1,
                    // series 0 moves from band 6-7 to band 8-9, and an empty label and the title
                    // are inserted at slots 6 and 7. The new series then falls in band 6-7.
                    var tmp = (LineSeries)this.PlotModel.Series[i];
                    var copy = tmp.Points.ToList();
                    tmp.Points.Clear();

                    // 2段上げる
                    foreach (var item in copy)
                    {
                        tmp.Points.Add(new DataPoint(item.X, item.Y + 2));
                    }
                }

                // 差し下がり挿入位置
                var pos = 2 * (this.WaveCount - insertPos);

                // 下がり段挿入位置に新規作成ラベルを挿入
                axis.ActualLabels.Insert(pos, string.Empty);

                // 上がり段挿入位置に新規作成ラベルを挿入
                axis.ActualLabels.Insert(pos + 1, title);
            }
            else
            {
                // 将来の波形数を見込んであらかじめ描画段数を確保して表示していき、上から詰めて表示していく
                // ラベルを挿入するため、末尾から対象位置までシフトする
                for (var i = this.PlotModel.Series.Count - 1; i >= insertPos; i--)
                {
                    // シフトする波形データを追加する（値を2引いて下にシフト）
                    var tmp = (LineSeries)this.PlotModel.Series[i];
                    var copy = tmp.Points.ToList();
                    tmp.Points.Clear();

                    foreach (var item in copy)
                    {
                        tmp.Points.Add(new DataPoint(item.X, item.Y - 2));
                    }

                    // シフトするラベルを上げ段位置から下げ段位置に付け替え
                    var pos = ((this.minLines - (i + 1)) * 2) + 1;
                    // Series i sits in band minLines-1-i from the bottom, with its title at slot
                    // (minLines-(i+1))*2+1. Moving the series down one band moves its title to the
                    // odd slot two below. Walking from the last series upward means each slot is
                    // copied before it is overwritten. For example, with minLines 4, two waves and
                    // insertPos 0, slot 3 takes slot 5 and then slot 5 takes slot 7.
                    axis.ActualLabels[pos - 2] = axis.ActualLabels[pos];

                    // シフト元のラベル位置は残るが、次に処理するときには上書きされているので処理しない
                }

                // Writes the title into the freed odd slot of the insert position, which is slot 7
                // in the example above.
                axis.ActualLabels[((this.minLines - (insertPos + 1)) * 2) + 1] = title;
            }

            // Thickness 3 is used for bold lines and 1 otherwise; the tag is what GetLine and
            // DeleteLine search by.
            var newLine = new LineSeries
            {
                StrokeThickness = isBold ? 3 : 1,
                YAxisKey = axis.Key,
                RenderInLegend = false,  // 凡例に出さない
                Color = color,           // 波形の色
                CanTrackerInterpolatePoints = false, // マウスカーソルで補間しない
                Tag = lineTag
            };

            line = newLine;

            // Inserting at insertPos keeps series order equal to top-to-bottom band order, which
            // AddDigitalPoint and AxisYTextColorFormat both rely on.
            this.PlotModel.Series.Insert(insertPos, line);

            this.WaveCount = this.PlotModel.Series.Count;

            // 波形描画段数
            int axisMax = this.WaveCount;

            // Below minLines waves the axis keeps minLines bands, so the empty bands stay at the
            // bottom.
            if (this.WaveCount <= this.minLines)
            {
                axisMax = this.minLines;
            }

            // Each band spans two category steps, so the axis limit is twice the band count.
            axis.Maximum = axisMax * 2;
            axis.AbsoluteMaximum = axisMax * 2;

            // 表示データ範囲を再設定する（縦軸伸縮の再計算をするため）
            axis.Reset();

            return line;
        }

        /// <summary>指定タグのラインと軸ラベルを削除する</summary>
        /// <param name="lineTag">ラインに振るタグ</param>
        public void DeleteLine(string lineTag)
        {
            // Reverses AddLine: removes the series, shifts the remaining points so bands stay
            // contiguous, resizes the axis and removes or blanks the deleted label. An unknown tag
            // does nothing.
            var line = this.GetLine(lineTag);
            if (line == null)
            {
                return;
            }

            var lineIndex = this.PlotModel.Series.IndexOf(line);
            this.PlotModel.Series.Remove(line);

            // From here on WaveCount is the count after removal, and the branches below depend on
            // it.
            this.WaveCount = this.PlotModel.Series.Count;

            // ラベル、波形とも末尾から位置を合わせるため、削除した位置に合わせて波形をシフトする
            if (this.WaveCount >= this.minLines)
            {
                // ラベルを詰めるため、削除位置から0までの波形を下にシフトする
                for (var i = lineIndex - 1; i >= 0; i--)
                {
                    // The axis shrinks by a band, so only the series that were above the deleted
                    // one move down by 2.
                    var tmp = (LineSeries)this.PlotModel.Series[i];
                    var copy = tmp.Points.ToList();
                    tmp.Points.Clear();

                    foreach (var item in copy)
                    {
                        tmp.Points.Add(new DataPoint(item.X, item.Y - 2));
                    }
                }
            }
            else
            {
                // 将来の波形数を見込んであらかじめ描画段数を確保して表示していき、上から詰めて表示していく
                // ラベルを詰めるため、削除位置から末尾までの波形を上にシフトする
                for (var i = lineIndex; i < this.WaveCount; i++)
                {
                    // The axis stays at minLines bands, so the series below the deleted one (now
                    // at indices from lineIndex on) move up by 2 to keep filling from the top.
                    var tmp = (LineSeries)this.PlotModel.Series[i];
                    var copy = tmp.Points.ToList();
                    tmp.Points.Clear();

                    // 2段上げる
                    foreach (var item in copy)
                    {
                        tmp.Points.Add(new DataPoint(item.X, item.Y + 2));
                    }
                }
            }

            // 波形描画段数
            int axisMax = this.WaveCount;

            if (this.WaveCount <= this.minLines)
            {
                axisMax = this.minLines;
            }

            var axisY = (CategoryAxis)this.GetAxisY(0);
            if (axisY == null)
            {
                return;
            }

            axisY.Maximum = axisMax * 2;
            axisY.AbsoluteMaximum = axisMax * 2;

            // 波形が規定数未満の場合、削除したラベルを空文字に差し替えて一段上げる
            if (this.WaveCount < this.minLines)
            {
                // 削除したラベルを空文字にする
                var pos = ((this.minLines - lineIndex) * 2) - 1;
                // The deleted wave's title sits at slot 2*(minLines-lineIndex)-1. The title is
                // blanked, and then each lower title is moved up one band. For example, with
                // minLines 4, three waves and lineIndex 0, slots 7 and 5 end up holding the old
                // titles from 5 and 3, and slots 3 and 1 become empty.
                axisY.ActualLabels[pos] = string.Empty;

                // 空文字ラベルを上に上げる
                for (int i = pos; i >= 2; i -= 2)
                {
                    axisY.ActualLabels[i] = axisY.ActualLabels[i - 2];
                    axisY.ActualLabels[i - 2] = string.Empty;
                }
            }
            else
            {
                // 削除した波形の空文字列ラベルと名称ラベルを削除する
                axisY.ActualLabels.RemoveAt(((this.WaveCount + 1 - lineIndex) * 2) - 2);
                // Both calls use the same index because the first removal moves the title into the
                // empty slot's place. For example, with 5 waves before deletion and lineIndex 1,
                // slots 6 and 7 are removed.
                axisY.ActualLabels.RemoveAt(((this.WaveCount + 1 - lineIndex) * 2) - 2);
            }

            // 表示データ範囲を再設定する（縦軸伸縮の再計算をするため）
            axisY.Reset();
        }

        public void DeleteAllLine()
        {
            // Resets the model to its just-initialized label layout: no series and minLines empty
            // bands. The axis limits set by AddLine are left as they are.
            this.PlotModel.Series.Clear();

            // 空ラベルにする
            var axisY = (CategoryAxis)this.GetAxisY(0);
            axisY.ActualLabels.Clear();
            // Two empty labels are added per reserved band, matching CreateAxisAndLine.
            for (int i = 0; i < this.minLines * 2; i++)
            {
                axisY.ActualLabels.Add(string.Empty);
            }

            this.WaveCount = 0;
        }

        /// <summary>デジタルラインのプロット処理</summary>
        /// <param name="lineData">どのラインの座標計算するか</param>
        /// <param name="x">プロットする点の０位置からの距離</param>
        /// <param name="y">プロットする点のデータ（0（H）,1（L）</param>
        public void AddDigitalPoint(LineSeries lineData, double x, double y)
        {
            // Appends one sample, where y is expected to be 0 or 1. The point lands in the wave's
            // band at level base+0.5 or base+1.5, so neighbouring bands never touch. Samples must
            // be added in increasing x.
            if (lineData == null)
            {
                return;
            }

            // 波形数が最小波形数に満たない場合は最小波形数で計算する
            int axisMax = this.PlotModel.Series.Count;

            if (axisMax <= this.minLines)
            {
                axisMax = this.minLines;
            }

            var lineIndex = this.PlotModel.Series.IndexOf(lineData);

            // For example, with 2 series and minLines 4, lineIndex 1 and y 1 give (4-1)*2 + 1 - 2
            // + 0.5 = 5.5, which is inside band 4-5 (the second band from the top).
            var positionY = ((axisMax - 1) * 2) + y - (lineIndex * 2) + 0.5;

            if (lineData.Points.Count > 0)
            {
                var lastPoint = lineData.Points.Last();

                // When the level changes by more than 0.1, a point at the new x with the old level
                // is added first. This turns the change into a horizontal run followed by a
                // vertical edge instead of a slanted line.
                if (Math.Abs(lastPoint.Y - positionY) > 10e-2)
                {
                    // X位置は移動先のX位置、Y位置は移動元のY位置とする（垂直線を引くため）
                    lineData.Points.Add(new DataPoint(x, lastPoint.Y)); // 垂直線の追加処理
                }
            }

            lineData.Points.Add(new DataPoint(x, positionY));
        }

        /// <summary>軸ラベルデータが存在する領域のピクセル数を、軸の幅を取得できるように計算する</summary>
        /// <returns>ピクセル単位でのラベルデータの横幅を返す</returns>
        public double GetAxisYAreaWidth()
        {
            // Measures each Y label with WPF text layout using the model's font and culture at 1
            // pixel per DIP, and keeps the widest.
            double maxLabelWidth = 0;

            // ラベルごとの表示幅の最大値を求める
            foreach (var label in ((CategoryAxis)this.PlotModel.Axes[1]).Labels)
            {
                // Axes[1] is the category axis that CreateAxisAndLine adds second to the fresh
                // model.
                var text = new System.Windows.Media.FormattedText(
                    label,
                    this.PlotModel.ActualCulture,
                    FlowDirection.LeftToRight,
                    new System.Windows.Media.Typeface(this.PlotModel.DefaultFont),
                    this.PlotModel.DefaultFontSize,
                    System.Windows.Media.Brushes.Black,
                    1);

                maxLabelWidth = Math.Max(maxLabelWidth, text.Width);
            }

            // Rounds up and adds a fixed 12-pixel margin; with no labels the result is 12.
            return Math.Ceiling(maxLabelWidth) + 12; // 軸長調整値
        }

        /// <summary>デジタル波形のトリガー線を追加する</summary>
        /// <param name="x">トリガー線を引くX位置</param>
        public void AddTriggerLine(double x)
        {
            // The suffix is the annotation count minus 2, so the first trigger is numbered 0 when
            // two other annotations are already present. RemoveAllTriggerLine finds trigger lines
            // by the "Trigger" text in the tag, not by the number.
            var innerIndex = this.PlotModel.Annotations.Count - 2;

            var triggerLine = new LineAnnotation
            {
                StrokeThickness = 2,
                LineStyle = LineStyle.Dot,
                Type = LineAnnotationType.Vertical,
                Color = OxyColor.FromRgb(0x00, 0x00, 0x00),
                Tag = "Trigger" + innerIndex,

                // 横位置優先で縦線を作成する
                X = x
            };

            this.PlotModel.Annotations.Add(triggerLine);
        }

        /// <summary>すべてのトリガー線を表示から消す</summary>
        public void RemoveAllTriggerLine()
        {
            // The matches are copied with ToList first, because removing items from the collection
            // while enumerating it directly would throw.
            foreach (var oldTriggerLine in this.PlotModel.Annotations.Where(x => x.Tag.ToString().Contains("Trigger")).ToList())
            {
                this.PlotModel.Annotations.Remove(oldTriggerLine);
            }
        }

        /// <summary>X軸変更時に変更通知を行う</summary>
        /// <param name="sender">PlotModel</param>
        /// <param name="e">AxisChangedEventArgs</param>
        protected override void AxisXChanged(object sender, AxisChangedEventArgs e)
        {
            // Lets the base class handle the change first, then tells listeners that the X range
            // moved.
            base.AxisXChanged(sender, e);

            this.UpdateAxisXChangeEventHandler?.Invoke(this);
        } // End of Method AxisXChanged

        /// <summary>軸ラベルテキスト色を設定する関数</summary>
        /// <param name="stepValue">ラベル位置</param>
        /// <returns>表示するラベル</returns>
        protected virtual string AxisYTextColorFormat(double stepValue)
        {
            // Works as the Y axis label formatter. It returns the label for a category step and,
            // as a side effect, sets the axis text color to the color of the wave that owns that
            // label.
            var axisY = (CategoryAxis)this.PlotModel.Axes.Last();

            if (axisY == null)
            {
                return string.Empty;
            }

            // The step is truncated to an integer index. Empty or out-of-range labels return an
            // empty string. step/2 counts bands from the bottom, minus the empty padding bands
            // below minLines. For example, with minLines 4, 2 waves and step 7, the result is 3-2
            // = 1, which maps to series 2-1-1 = 0, the top wave.
            int step = (int)stepValue;   // 小数は含まない

            // ラベルが存在しない場合は表示を飛ばす
            if ((axisY.Labels.Count - 1) < step || axisY.Labels[step] == string.Empty)
            {
                return string.Empty;
            }

            // ０始まりは偶数。（波形数が基準の本数に足りていない場合は補正数を減算する）
            int waveIndex = (step / 2) - (this.WaveCount < this.minLines ? this.minLines - this.WaveCount : 0);

            // 対応する波形が存在しない場合は空白を返す
            if (axisY.PlotModel.Series.Count - 1 < waveIndex)
            {
                return string.Empty;
            }

            // ラベルは末尾の波形から対応するため、末尾から逆算して波形を取得する
            var waveLine = (LineSeries)axisY.PlotModel.Series[axisY.PlotModel.Series.Count - 1 - waveIndex];
            // Copies the wave's color, alpha included, into the axis text color before the label
            // text is returned.
            axisY.TextColor = OxyColor.FromArgb(waveLine.Color.A, waveLine.Color.R, waveLine.Color.G, waveLine.Color.B);

            return axisY.Labels[step];
        }

        private void CreateAxisAndLine()
        {
            // X軸
            var axisCollection = this.PlotModel.Axes;

            // The X axis starts with a Maximum of 0, has no upper zoom limit and hides its numbers
            // and title; IsVisibleXAxis toggles them later.
            var axisX = new LinearAxis
            {
                Position = AxisPosition.Bottom,                                     // X軸位置指定
                TextColor = OxyColor.FromArgb(0x00, 0x00, 0x00, 0x00),              // 罫線のX軸数値表示を表示しない（軸線は表示する）
                TitleColor = OxyColor.FromArgb(0x00, 0x00, 0x00, 0x00),              // 罫線のX軸タイトル表示を表示しない（軸線は表示する）
                MajorGridlineStyle = LineStyle.Solid,                               // 罫線の表示
                MinorGridlineStyle = LineStyle.Solid,                               // 罫線の表示
                MajorGridlineThickness = 1,                                         // 罫線の太さ
                MinorGridlineThickness = 1,                                         // 罫線の太さ
                MajorGridlineColor = OxyColor.FromRgb(0xE4, 0xE4, 0xE4),            // 罫線の色
                FontSize = 12,                                                      // フォントサイズ
                MajorStep = 200,                                                    // 表示メモリ数
                MinorStep = 200,                                                    // メモリ間の小目盛の数
                Minimum = 0,        // 表示でのメモリ最小値
                Maximum = 0,        // 表示でのメモリ最大値
                AbsoluteMinimum = 0,  // 許容されるメモリ最小値（拡大限度）
                AbsoluteMaximum = int.MaxValue,   // 許容されるメモリ最大値（拡大限度）
                StringFormat = "0",
                Tag = "XAxis"
            };

            axisCollection.Add(axisX);

            // Axes.Last() is the X axis just added, so only X axis changes reach AxisXChanged.
            this.PlotModel.Axes.Last().AxisChanged += this.AxisXChanged;

            // Y軸
            var axisY0 = new CategoryAxis
            {
                Position = AxisPosition.Left,                          // Y軸位置指定
                TextColor = OxyColor.FromAColor(byte.MaxValue, OxyColor.FromRgb(0x00, 0x00, 0x00)),              // 罫線のY軸数値表示をする（軸線は表示する）
                TitleColor = OxyColor.FromRgb(0x00, 0x00, 0x00),              // 罫線のY軸タイトル表示をする（軸線は表示する）
                MajorGridlineStyle = LineStyle.Solid,                                // 罫線の表示（Y軸ラベルそのものは出しつつ、罫線を出す）
                MinorGridlineStyle = LineStyle.None,                                // 罫線の表示（小目盛の罫線を出さない）
                MajorGridlineThickness = 1,                                         // 罫線の太さ
                MinorGridlineThickness = 0,                                         // 罫線の太さ
                MajorGridlineColor = OxyColor.FromRgb(0xE4, 0xE4, 0xE4),            // 罫線の色
                AxislineStyle = LineStyle.Solid,                               // 軸線の表示
                FontSize = 12,                                                      // フォントサイズ
                MajorStep = 1,                                                      // 表示メモリ数
                MinorStep = 0.5,                                                    // メモリ間の小目盛の数
                Maximum = this.minLines * 2,        // 表示でのメモリ最大値
                Minimum = 0,        // 表示でのメモリ最小値
                AbsoluteMaximum = this.minLines * 2,  // 許容されるメモリ最大値（拡大限度）
                AbsoluteMinimum = 0,  // 許容されるメモリ最小値（拡大限度）
                Key = "Y0",                                                         // 軸に付属パラメータ追加
                PositionTier = 6,                                                   // 複数Y位置（軸関係）に対してTier値が小さいものが左から順番に表示される
                IsZoomEnabled = false                                               // グラフの軸に沿った拡大縮小を禁止する
            };

            // The Y axis uses integer category steps, and its limits of minLines*2 match the
            // reserved bands. Zooming is disabled so the bands always fill the height.
            this.PlotModel.Axes.Add(axisY0);

            // Each reserved band starts with two empty labels, so AddLine's index arithmetic finds
            // valid slots from the first wave on.
            for (int i = 0; i < this.minLines * 2; i++)
            {
                axisY0.ActualLabels.Add(string.Empty);
            }

            this.AxisYCount = 1;

            // The formatter is assigned last, after the labels exist.
            axisY0.LabelFormatter = this.AxisYTextColorFormat;
        }
    }
}
