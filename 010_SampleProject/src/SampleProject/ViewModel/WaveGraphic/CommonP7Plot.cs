/*
 * Shared graph logic on an OxyPlot PlotModel. The X axis is the first bottom axis, and the Y axes
 * are all the other axes in order. Two vertical cursor annotations can be dragged with the left
 * mouse button. Each cursor move goes through the Cursol1X/Cursol2X setters, which clamp the value
 * to the lines' X range, move the annotation, redraw the plot and call UpdateCursolValues. That
 * method refills the string dictionaries of cursor values and between-cursor statistics, keyed by
 * Y-axis tag plus tab plus line tag, and then raises UpdateCursorPositionEvent. PlotModel must be
 * set before CreateCursor is called, and hidden cursors are parked at HideCursorPosX while their
 * positions are kept.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Media;
using OxyPlot;
using OxyPlot.Annotations;
using OxyPlot.Axes;
using OxyPlot.Series;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>X軸が変わった時に呼ばれるメソッド</summary>
    public delegate void UpdateAxisXChangeEvent(CommonP7Plot plot);

    /// <summary>Y軸が変わった時に呼ばれるメソッド</summary>
    public delegate void UpdateAxisYChangeEvent();

    /// <summary>
    /// グラフ共通部分(PlotModel、X軸、カーソル線2本とカーソル位置の値、線の色・太さ)
    /// </summary>
    public class CommonP7Plot : ViewModelBase
    {
        /// <summary>カーソルを表示しないときの位置(軸の外)</summary>
        protected const double HideCursorPosX = -10000;

        /// <summary>カーソルキーのY軸タグとラインタグの区切り</summary>
        private const string CursolKeySeparator = "\t";

        /// <summary>
        /// These hold the state behind the checkbox and the cursor positions; the positions keep
        /// their values while the cursors are hidden, because only the annotations are moved off
        /// the axis.
        /// </summary>
        private bool isCheckedLineCursol;
        private double cursol1X;
        private double cursol2X;

        /// <summary>カーソル線をドラッグ中か</summary>
        private LineAnnotation dragCursor;

        /// <summary>
        /// No PlotModel, axes or cursors are created here; PlotModel starts as null, so the members
        /// that check for null do nothing until it is assigned.
        /// </summary>
        public CommonP7Plot(bool isUseRefWave)
        {
            IsUseRefWave = isUseRefWave;
        }

        /// <summary>カーソル位置を更新した時に呼ばれるメソッド</summary>
        public delegate void UpdateCursorPositionHandler();

        /// <summary>カーソル位置を更新した時に発生するイベント</summary>
        public UpdateCursorPositionHandler UpdateCursorPositionEvent { get; set; }

        /// <summary>参照波形を使用するか</summary>
        protected bool IsUseRefWave { get; }

        /// <summary>グラフ</summary>
        public PlotModel PlotModel { get; set; }

        /// <summary>波形(線)の数</summary>
        public int WaveCount { get; set; }

        /// <summary>Y軸の数</summary>
        public int AxisYCount { get; set; }

        /// <summary>色の選択肢(線の色を選ぶダイアログのカスタム色)</summary>
        public List<SolidColorBrush> ColorList { get; } = new List<SolidColorBrush>
        {
            new SolidColorBrush(Color.FromRgb(255, 0, 0)),
            new SolidColorBrush(Color.FromRgb(0, 0, 255)),
            new SolidColorBrush(Color.FromRgb(0, 160, 0)),
            new SolidColorBrush(Color.FromRgb(255, 140, 0)),
            new SolidColorBrush(Color.FromRgb(255, 0, 255)),
            new SolidColorBrush(Color.FromRgb(0, 206, 209)),
            new SolidColorBrush(Color.FromRgb(128, 0, 128)),
            new SolidColorBrush(Color.FromRgb(128, 128, 0)),
        };

        /// <summary>カーソル1(縦線)</summary>
        public LineAnnotation LineAnnotation1 { get; protected set; }

        /// <summary>カーソル2(縦線)</summary>
        public LineAnnotation LineAnnotation2 { get; protected set; }

        /// <summary>カーソルを消した時のカーソル1位置(負は保存なし)</summary>
        public double BackupCursol1X { get; set; } = -1;

        /// <summary>カーソルを消した時のカーソル2位置(負は保存なし)</summary>
        public double BackupCursol2X { get; set; } = -1;

        /// <summary>カーソル1位置での各線の値(キーはGetCursolKey)</summary>
        public Dictionary<string, string> LineCursol1Values { get; } = new Dictionary<string, string>();

        /// <summary>カーソル2位置での各線の値</summary>
        public Dictionary<string, string> LineCursol2Values { get; } = new Dictionary<string, string>();

        /// <summary>カーソル間の平均</summary>
        public Dictionary<string, string> CursolAverages { get; } = new Dictionary<string, string>();

        /// <summary>カーソル2とカーソル1の値の差</summary>
        public Dictionary<string, string> CursolDiffs { get; } = new Dictionary<string, string>();

        /// <summary>カーソル間の最大</summary>
        public Dictionary<string, string> CursolMaxs { get; } = new Dictionary<string, string>();

        /// <summary>カーソル間の最小</summary>
        public Dictionary<string, string> CursolMins { get; } = new Dictionary<string, string>();

        /// <summary>カーソル間の標準偏差</summary>
        public Dictionary<string, string> CursolStdDevs { get; } = new Dictionary<string, string>();

        /// <summary>カーソル2とカーソル1の時間差</summary>
        public double Cursol12Diff => Cursol2X - Cursol1X;

        /// <summary>
        /// カーソル表示チェックボックスにチェックがついているか。
        /// 同じ値を入れ直してもカーソルを置き直す(保存位置がなければ表示範囲の1/4と3/4)。
        /// </summary>
        public virtual bool IsCheckedLineCursol
        {
            get
            {
                return isCheckedLineCursol;
            }

            set
            {
                // The previous state is kept so that positions are backed up only on a change from
                // shown to hidden; a repeated uncheck then does not undo a ResetCursorBackup made
                // while the cursors were hidden.
                bool wasChecked = isCheckedLineCursol;
                isCheckedLineCursol = value;
                // Before CreateCursor has run, only the flag is stored and the change is
                // announced; nothing is placed.
                if (LineAnnotation1 == null || LineAnnotation2 == null)
                {
                    OnPropertyChanged(() => IsCheckedLineCursol);
                    return;
                }

                if (value)
                {
                    // The default placement uses the visible axis range. If there is no axis, or
                    // the range is empty (for example 0..0 before the first render), it falls back
                    // to 0 up to the largest X of the line points.
                    var axis = GetAxisX();
                    double min = axis?.ActualMinimum ?? 0;
                    double max = axis?.ActualMaximum ?? 0;
                    if (!(max > min))
                    {
                        min = 0;
                        max = GetXMaxOfLines();
                    }

                    // A backup of -1 means none was saved. With an axis range of 0..100 and no
                    // backups, the cursors go to 25 and 75. Each assignment runs the setter, so
                    // the value is clamped and the statistics are recalculated.
                    Cursol1X = BackupCursol1X >= 0 ? BackupCursol1X : min + ((max - min) * 0.25);
                    Cursol2X = BackupCursol2X >= 0 ? BackupCursol2X : min + ((max - min) * 0.75);
                    // This is set explicitly because the setter returns early when the value is
                    // almost unchanged, which would leave the annotation at the hidden position.
                    LineAnnotation1.X = Cursol1X;
                    LineAnnotation2.X = Cursol2X;
                }
                else
                {
                    if (wasChecked)
                    {
                        BackupCursol1X = Cursol1X;
                        BackupCursol2X = Cursol2X;
                    }

                    // The annotations are moved outside any normal axis range, but Cursol1X and
                    // Cursol2X keep their values.
                    LineAnnotation1.X = HideCursorPosX;
                    LineAnnotation2.X = HideCursorPosX;
                }

                OnPropertyChanged(() => IsCheckedLineCursol);
                PlotModel?.InvalidatePlot(false);
                // The statistics are recalculated even when the cursors are hidden, using the
                // stored positions.
                UpdateCursolValues();
            }
        }

        /// <summary>カーソル1位置</summary>
        public virtual double Cursol1X
        {
            get
            {
                return cursol1X;
            }

            set
            {
                // The raw value is compared before clamping; an almost unchanged value skips the
                // notification, the redraw and the recalculation.
                if (IsNearEqual(value, cursol1X))
                {
                    return;
                }

                // For example, if the points span X 0..50, a value of 80 is stored as 50; with no
                // points the value is kept as given.
                cursol1X = ClampToLines(value);
                // The annotation follows only while the cursors are shown, so hidden cursors stay
                // parked.
                if (IsCheckedLineCursol && LineAnnotation1 != null)
                {
                    LineAnnotation1.X = cursol1X;
                }

                OnPropertyChanged(() => Cursol1X);
                PlotModel?.InvalidatePlot(false);
                UpdateCursolValues();
            }
        }

        /// <summary>カーソル2位置</summary>
        public virtual double Cursol2X
        {
            get
            {
                return cursol2X;
            }

            set
            {
                if (IsNearEqual(value, cursol2X))
                {
                    return;
                }

                // Works the same way as Cursol1X, but for the second cursor and its annotation.
                cursol2X = ClampToLines(value);
                if (IsCheckedLineCursol && LineAnnotation2 != null)
                {
                    LineAnnotation2.X = cursol2X;
                }

                OnPropertyChanged(() => Cursol2X);
                PlotModel?.InvalidatePlot(false);
                UpdateCursolValues();
            }
        }

        /// <summary>X軸(最初の軸)を取得</summary>
        public Axis GetAxisX()
        {
            // Returns null when there is no PlotModel or no axis at the bottom.
            return PlotModel?.Axes.FirstOrDefault(x => x.Position == AxisPosition.Bottom);
        }

        /// <summary>index番目のY軸を取得</summary>
        public Axis GetAxisY(int index)
        {
            var axisX = GetAxisX();
            // The index counts every axis except the chosen X axis, in the order of the Axes
            // collection; an index out of range gives null.
            return PlotModel?.Axes.Where(x => x != axisX).ElementAtOrDefault(index);
        }

        /// <summary>カーソルを動かせる最大値(線のXの最大。線がなければ制限なし)</summary>
        public double GetXMax()
        {
            // With no points, double.MaxValue is returned so that callers apply no limit.
            if (PlotModel == null || !PlotModel.Series.OfType<LineSeries>().Any(x => x.Points.Count > 0))
            {
                return double.MaxValue;
            }

            return GetXMaxOfLines();
        }

        /// <summary>カーソルの保存位置を消す(次に表示する時は既定位置)</summary>
        public void ResetCursorBackup()
        {
            // -1 marks that no position is saved, because IsCheckedLineCursol uses only backups
            // that are 0 or more.
            BackupCursol1X = -1;
            BackupCursol2X = -1;
        }

        /// <summary>ズーム・パンを元に戻す</summary>
        public void ZoomAndPanReset()
        {
            if (PlotModel == null)
            {
                return;
            }

            PlotModel.ResetAllAxes();
            PlotModel.InvalidatePlot(false);
        }

        /// <summary>線の色を設定</summary>
        public void SetLineColor(Color color, LineSeries line)
        {
            if (line == null)
            {
                return;
            }

            // The alpha channel is kept, so transparent WPF colors stay transparent in the plot.
            line.Color = OxyColor.FromArgb(color.A, color.R, color.G, color.B);
        }

        /// <summary>線の太さを設定</summary>
        public void SetLineStrokeThickness(double thickness, LineSeries line)
        {
            if (line == null)
            {
                return;
            }

            line.StrokeThickness = thickness;
        }

        /// <summary>Y軸の目盛間隔を更新する</summary>
        public virtual void UpdateYStepRange(LinearAxis axis)
        {
        }

        /// <summary>線ごとのカーソル値のキー(Y軸タグ + ラインタグ)</summary>
        public string GetCursolKey(LineSeries line)
        {
            // The axis whose Key equals the line's YAxisKey supplies the first part. A missing
            // axis or a tag that is not a string gives an empty part; for example, axis tag
            // "Speed" and line tag "Ch1" give "Speed\tCh1".
            var axis = PlotModel?.Axes.FirstOrDefault(x => x.Key == line.YAxisKey);
            return (axis?.Tag as string ?? string.Empty) + CursolKeySeparator + (line.Tag as string ?? string.Empty);
        }

        /// <summary>カーソルキーからラインタグを取り出す</summary>
        public string GetLineTagFromCursolKey(string cursolKey)
        {
            // "Speed\tCh1" splits into two parts and gives "Ch1". A key with no tab, or a tag that
            // itself contains a tab, does not split into exactly two parts and gives an empty
            // string.
            var keys = (cursolKey ?? string.Empty).Split(new[] { CursolKeySeparator }, StringSplitOptions.None);
            return keys.Length == 2 ? keys[1] : string.Empty;
        }

        /// <summary>カーソルキーからY軸タグを取り出す</summary>
        public string GetYAxisTagFromCursolKey(string cursolKey)
        {
            var keys = (cursolKey ?? string.Empty).Split(new[] { CursolKeySeparator }, StringSplitOptions.None);
            return keys.Length == 2 ? keys[0] : string.Empty;
        }

        /// <summary>カーソルキーの線の色(線がなければnull)</summary>
        public SolidColorBrush GetLineColorFromCursolKey(string cursolKey)
        {
            // When several lines have the same key, the first one wins. ActualColor is used so
            // that automatically chosen colors are returned too.
            var line = PlotModel?.Series.OfType<LineSeries>().FirstOrDefault(x => GetCursolKey(x) == cursolKey);
            if (line == null)
            {
                return null;
            }

            var color = line.ActualColor;
            return new SolidColorBrush(Color.FromArgb(color.A, color.R, color.G, color.B));
        }

        /// <summary>
        /// カーソル位置の値と、カーソル間の統計(平均、差、最大、最小、標準偏差)を計算し、カーソル位置の更新を通知する
        /// </summary>
        public void UpdateCursolValues()
        {
            // Every dictionary is emptied first so that lines removed since the last call leave no
            // old entries; with no PlotModel they stay empty.
            LineCursol1Values.Clear();
            LineCursol2Values.Clear();
            CursolAverages.Clear();
            CursolDiffs.Clear();
            CursolMaxs.Clear();
            CursolMins.Clear();
            CursolStdDevs.Clear();

            if (PlotModel != null)
            {
                // Sorting the two positions makes the range the same whichever cursor is on the
                // left.
                double start = Math.Min(Cursol1X, Cursol2X);
                double end = Math.Max(Cursol1X, Cursol2X);
                foreach (var line in PlotModel.Series.OfType<LineSeries>())
                {
                    string key = GetCursolKey(line);
                    double? value1 = GetValueAt(line, Cursol1X);
                    double? value2 = GetValueAt(line, Cursol2X);
                    // The value dictionaries have no key for a line when its cursor is outside
                    // that line's X range; the difference and statistics dictionaries always get a
                    // key, with "----" when there is no value.
                    if (value1.HasValue)
                    {
                        LineCursol1Values[key] = FormatValue(value1.Value);
                    }

                    if (value2.HasValue)
                    {
                        LineCursol2Values[key] = FormatValue(value2.Value);
                    }

                    // The difference is cursor 2's value minus cursor 1's value, not an absolute
                    // value.
                    CursolDiffs[key] = value1.HasValue && value2.HasValue ? FormatValue(value2.Value - value1.Value) : "----";

                    // Points exactly on either cursor are included; values between points are not
                    // interpolated.
                    var values = line.Points.Where(p => p.X >= start && p.X <= end).Select(p => p.Y).ToList();
                    if (values.Count == 0)
                    {
                        CursolAverages[key] = CursolMaxs[key] = CursolMins[key] = CursolStdDevs[key] = "----";
                        continue;
                    }

                    double average = values.Average();
                    CursolAverages[key] = FormatValue(average);
                    CursolMaxs[key] = FormatValue(values.Max());
                    CursolMins[key] = FormatValue(values.Min());
                    // This is the population standard deviation (divided by n); for values 1 and 3
                    // the average is 2, the squared deviations sum to 2, and the result is
                    // sqrt(2/2) = "1.00".
                    CursolStdDevs[key] = FormatValue(Math.Sqrt(values.Sum(v => (v - average) * (v - average)) / values.Count));
                }
            }

            // The event is raised even when there is no PlotModel, so listeners still see the
            // cleared dictionaries.
            UpdateCursorPositionEvent?.Invoke();
        }

        /// <summary>ほぼ同じ値か</summary>
        protected static bool IsNearEqual(double value1, double value2)
        {
            // The tolerance is an absolute 1e-9, whatever the size of the values.
            return Math.Abs(value1 - value2) < 1e-9;
        }

        /// <summary>
        /// カーソル1の位置を設定する(線の範囲に収める)
        /// </summary>
        /// <returns>位置が変わった時true</returns>
        protected bool SetCursolX1(double value)
        {
            // Unlike the setter, this clamps to the axis's absolute limits instead of the line
            // points, and it raises no PropertyChanged, redraw or recalculation; the caller must
            // do those. It returns false when the cursor does not exist yet or the position would
            // not change.
            if (LineAnnotation1 == null || IsNearEqual(value, cursol1X))
            {
                return false;
            }

            var axis = GetAxisX();
            if (axis != null)
            {
                value = Math.Max(axis.AbsoluteMinimum, Math.Min(value, axis.AbsoluteMaximum));
            }

            cursol1X = value;
            if (IsCheckedLineCursol)
            {
                LineAnnotation1.X = cursol1X;
            }

            return true;
        }

        /// <summary>軸と線を作る</summary>
        protected virtual void CreateAxisAndLine(int axisYCount, int waveCount, bool isUseRefWave)
        {
        }

        /// <summary>カーソル線2本を作る(表示しない位置に置く)。ドラッグで動かせる</summary>
        protected virtual void CreateCursor()
        {
            // PlotModel must already be set, or adding the annotations throws a
            // NullReferenceException.
            LineAnnotation1 = CreateCursorLine("lineAnnotation1");
            LineAnnotation2 = CreateCursorLine("lineAnnotation2");
            PlotModel.Annotations.Add(LineAnnotation1);
            PlotModel.Annotations.Add(LineAnnotation2);
        }

        /// <summary>カーソル線のマウスダウン(ドラッグ開始)</summary>
        protected virtual void MouseDown(object sender, OxyMouseDownEventArgs e)
        {
            // Only the left button starts a drag.
            if (e.ChangedButton != OxyMouseButton.Left)
            {
                return;
            }

            // Any sender other than a LineAnnotation leaves dragCursor null, and the event is not
            // marked as handled.
            dragCursor = sender as LineAnnotation;
            e.Handled = dragCursor != null;
        }

        /// <summary>カーソル線のドラッグ</summary>
        protected virtual void MouseMove(object sender, OxyMouseEventArgs e)
        {
            var axis = GetAxisX();
            if (dragCursor == null || axis == null)
            {
                return;
            }

            // The mouse position is converted from screen pixels to a data X value. Going through
            // the setter clamps it and recalculates the statistics on every move.
            double x = axis.InverseTransform(e.Position.X);
            if (dragCursor == LineAnnotation1)
            {
                Cursol1X = x;
            }
            else if (dragCursor == LineAnnotation2)
            {
                Cursol2X = x;
            }

            e.Handled = true;
        }

        /// <summary>カーソル線のマウスアップ(ドラッグ終了)</summary>
        protected virtual void MouseUp(object sender, OxyMouseEventArgs e)
        {
            // The event is marked as handled only if a drag was in progress.
            e.Handled = dragCursor != null;
            dragCursor = null;
        }

        /// <summary>グラフのマウスダウン</summary>
        protected virtual void GraphMouseDown(object sender, OxyMouseDownEventArgs e)
        {
        }

        /// <summary>グラフのマウス移動</summary>
        protected virtual void GraphMouseMove(object sender, OxyMouseEventArgs e)
        {
        }

        /// <summary>グラフのマウスアップ</summary>
        protected virtual void GraphMouseUp(object sender, OxyMouseEventArgs e)
        {
        }

        /// <summary>X軸が変わった</summary>
        protected virtual void AxisXChanged(object sender, AxisChangedEventArgs e)
        {
        }

        /// <summary>Y軸が変わった(目盛間隔を更新)</summary>
        protected virtual void AxisYChanged(object sender, AxisChangedEventArgs e)
        {
            // Only LinearAxis senders are passed on, and the base UpdateYStepRange does nothing.
            if (sender is LinearAxis axis)
            {
                UpdateYStepRange(axis);
            }
        }

        private static string FormatValue(double value)
        {
            // Two decimal places in the current culture; for example, 3.14159 becomes "3.14".
            return value.ToString("F2");
        }

        /// <summary>x以前の最後の点の値(補間しない)。線の範囲外ならnull</summary>
        private static double? GetValueAt(LineSeries line, double x)
        {
            // The first and last points are used as the bounds, which assumes the points are
            // sorted by X. For points (0,1) and (10,5), x=7 gives 1 (no interpolation) and x=11
            // gives null.
            if (line.Points.Count == 0 || x < line.Points[0].X || x > line.Points[line.Points.Count - 1].X)
            {
                return null;
            }

            return line.Points.LastOrDefault(p => p.X <= x).Y;
        }

        /// <summary>線のXの範囲に収める(線がなければそのまま)</summary>
        private double ClampToLines(double value)
        {
            // The limits come from the points of all lines together, not from the line being read.
            var xs = PlotModel?.Series.OfType<LineSeries>().SelectMany(x => x.Points).Select(p => p.X).ToList();
            if (xs == null || xs.Count == 0)
            {
                return value;
            }

            return Math.Max(xs.Min(), Math.Min(value, xs.Max()));
        }

        private double GetXMaxOfLines()
        {
            // Returns 0 when there is no PlotModel or no points.
            return PlotModel?.Series.OfType<LineSeries>().SelectMany(x => x.Points).Select(p => p.X).DefaultIfEmpty(0).Max() ?? 0;
        }

        private LineAnnotation CreateCursorLine(string tag)
        {
            // Each cursor starts at the hidden position and stays hidden until IsCheckedLineCursol
            // is set. ClipByYAxis is false, so the line runs the full plot height.
            var line = new LineAnnotation
            {
                StrokeThickness = 2,
                Type = LineAnnotationType.Vertical,
                ClipByYAxis = false,
                Color = OxyColor.FromRgb(0, 128, 0),
                Tag = tag,
                X = HideCursorPosX,
            };
            // Dragging is handled only through these annotation events, so only the cursor lines
            // can set dragCursor.
            line.MouseDown += MouseDown;
            line.MouseMove += MouseMove;
            line.MouseUp += MouseUp;
            return line;
        }
    }
}
