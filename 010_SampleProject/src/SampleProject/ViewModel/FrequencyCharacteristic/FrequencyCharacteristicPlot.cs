/*
 * Builds and drives an OxyPlot frequency-characteristic graph. Init creates the model, a
 * logarithmic frequency X axis, two green cursor lines and red and blue resonance lines, then
 * attaches mouse and update handlers. Callers add at most one tagged Y axis with AddAxisY and hang
 * tagged line series off it through AddLine, GetLine and DeleteLine, which find a series by its
 * tag together with the Y axis key. The cursor properties move the annotations and relabel them,
 * raise change notifications and redraw, using HideCursorPosY and the base's HideCursorPosX as
 * "hidden" positions. After every model update, each Y axis major step is recomputed from the plot
 * height so its labels fit.
 */
using OxyPlot;
using OxyPlot.Annotations;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Common;
using SampleProject.ViewModel.WaveGraphic;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class FrequencyCharacteristicPlot : CommonP7Plot
    {
        // カーソル2を表示しないときの座標
        private const double HideCursorPosY = double.MaxValue;

        public FrequencyCharacteristicPlot(bool isCursor2, bool isUseRefWave) : base(isUseRefWave)
        {
        }

        /// <summary>
        /// Upper frequency limit of the graph: 8000 in maker mode, 5000 otherwise. It is read only
        /// when CreateAxisAndLine builds the X axis, so switching the mode afterwards leaves an
        /// existing axis unchanged.
        /// </summary>
        public static int GraphMaxFrequency
        {
            get
            {
                if (WelvarexManager.Instance.IsMakerMode)
                {
                    return 8000;
                }
                else
                {
                    return 5000;
                }
            }
        }

        private bool isCheckedLineCursol = false;
        /// <summary>
        /// カーソル表示チェックボックスにチェックがついているかを取得・設定します
        /// </summary>
        public override bool IsCheckedLineCursol
        {
            get
            {
                return isCheckedLineCursol;
            }

            set
            {
                // Setting the same value again does nothing, so no notification or cursor event
                // fires.
                if (isCheckedLineCursol == value) { return; }

                isCheckedLineCursol = value;
                if (IsCheckedLineCursol == false)
                {
                    /*********************************************
                     * カーソル表示オフのときの処理
                     *********************************************/
                    LineAnnotation1.X = HideCursorPosX;
                    // The position is saved here so that turning the cursor back on can restore it
                    // in the other branch.
                    BackupCursol1X = Cursol1X;

                    // Only the annotation is moved away; the cursol2Y field keeps its old number,
                    // so Cursol2Y still returns that value after the cursor is hidden.
                    LineAnnotation2.Y = HideCursorPosY;

                	// カーソル2Yの値を更新
                    OnPropertyChanged(() => Cursol2Y);

                    // PlotModelの更新
                    PlotModel.InvalidatePlot(true);
                }
                else
                {
                    /*********************************************
                     * カーソル表示オンのときの処理
                     *********************************************/
                	// カーソル1が紐づくX軸の取得
                    var axis = PlotModel.Axes
                        .Where(a => a.Position == AxisPosition.Bottom)
                        .FirstOrDefault();

                    // The cursor is restored only when a bottom (frequency) axis exists, which
                    // requires Init to have run CreateAxisAndLine.
                    if (axis != null)
                    {
                        // A negative backup is replaced by the default 80; any other stored value
                        // is restored as is, e.g. a backup of 1200 puts the cursor back at 1200.
                        if (BackupCursol1X < 0)
                        {
                            // Assigning through the Cursol1X property rather than a field runs
                            // SetCursolX1 and that setter's label, notification, redraw and event
                            // steps.
                            Cursol1X = 80;
                        }
                        else
                        {
                            Cursol1X = BackupCursol1X;
                        }
                        LineAnnotation1.X = Cursol1X;
                        OnPropertyChanged(() => Cursol1X);
                        // N2 rounds to two decimals with the current culture's group separators
                        // and appends two spaces, e.g. 80 gives "80.00  ".
                        LineAnnotation1.Text = $"{Cursol1X:N2}  ";
                        UpdateCursorPositionEvent?.Invoke();
                    }
                }

                OnPropertyChanged(() => IsCheckedLineCursol);
                UpdateCursorPositionEvent?.Invoke();
            }
        }

        /// <summary>
        /// 横軸カーソルの横軸の値を取得・設定します。プロパティ。
        /// </summary>
        public override double Cursol1X
        {
            get
            {
                return base.Cursol1X;
            }

            set
            {
                // SetCursolX1 in the base decides whether the value is accepted; on false the
                // label, notification, redraw and cursor event are all skipped.
                if (SetCursolX1(value) == false) { return; }

                LineAnnotation1.Text = $"{Cursol1X:N2}  ";
                OnPropertyChanged(() => Cursol1X);
                PlotModel.InvalidatePlot(true);
                UpdateCursorPositionEvent?.Invoke();
            }
        }

        /// <summary>
        /// 横軸カーソルの横軸の値を設定します
        /// </summary>
        public double Cursol1XText
        {
            // Write-only and changes just the label, not the cursor position. Floor truncates to
            // two decimals before formatting, so 123.456 shows "123.45" where the Cursol1X setter
            // would round to "123.46"; negatives move down, so -1.234 shows "-1.24".
            set
            {
                LineAnnotation1.Text = $"{Math.Floor(value * 100) / 100:N2}  ";
            }
        }

        private double cursol2Y;
        /// <summary>
        /// カーソル2のY座標取得・設定するプロパティ
        /// </summary>
        public double? Cursol2Y
        {
            get
            {
                return cursol2Y;
            }

            set
            {
                // A number moves the horizontal cursor to that Y and labels it with two decimals.
                // Null hides it by storing HideCursorPosY and clearing the label, so after a null
                // the getter returns double.MaxValue, not null.
                if (value != null)
                {
                    cursol2Y = (double)value;
                    LineAnnotation2.Y = cursol2Y;
                    LineAnnotation2.Text = $"{cursol2Y:N2}";
                }
                else
                {
                    cursol2Y = HideCursorPosY;
                    LineAnnotation2.Y = cursol2Y;
                    LineAnnotation2.Text = string.Empty;
                }

                OnPropertyChanged(() => Cursol2Y);
                PlotModel.InvalidatePlot(true);
            }
        }

        /// <summary>
        /// 初期化をするメソッド
        /// </summary>
        public void Init()
        {
            /* PlotModel初期化 */
            PlotModel = new PlotModelForPreventException()
            {
                LegendPosition = LegendPosition.BottomRight,
                LegendOrientation = LegendOrientation.Horizontal,
                LegendPlacement = LegendPlacement.Outside,
            };

            /* 軸の作成 */
            CreateAxisAndLine(0, 0, false);

            // カーソルの作成
            CreateCursor();

            // 共振・反共振位置を示す線の作成
            CreateResonanceCursor();

            /* MouseDownイベントの登録 */
            PlotModel.MouseDown += GraphMouseDown;
            // The mouse and update handlers are attached to the model just created; calling Init
            // again builds a fresh model and attaches them to that one.
            PlotModel.MouseMove += GraphMouseMove;
            PlotModel.MouseUp += GraphMouseUp;
            // PlotModel_Updated relies on the X axis being the first axis, which holds because
            // CreateAxisAndLine runs above, before any AddAxisY call.
            PlotModel.Updated += PlotModel_Updated;
        }

        /// <summary>
        /// 指定した目盛線のタグのY軸を返却するメソッド
        /// </summary>
        /// <param name="tag">目盛線に付与されたタグ</param>
        /// <returns>指定した目盛線のタグのY軸を返却</returns>
        public LinearAxis GetAxisY(string tag)
        {
            // Compares each axis Tag as a string and never returns an axis tagged "XAxis"; yields
            // null when nothing matches.
            return (LinearAxis)PlotModel.Axes
                .Where(x => (string)x.Tag == tag && (string)x.Tag != "XAxis")
                .FirstOrDefault();
        }

        /// <summary>
        /// グラフ上のY軸に目盛線を引くメソッド
        /// </summary>
        /// <param name="yAxisTag">目盛線を引くY軸</param>
        public LinearAxis AddAxisY(string yAxisTag)
        {
            LinearAxis yAxis = this.GetAxisY(yAxisTag);
            if (yAxis != null)
            {
                // 指定したY軸に対し、既に目盛線を引いている場合、終了
                return yAxis;
            }

            // Number of axes besides the X axis that Init adds first.
            int axisCount = this.PlotModel.Axes.Count - 1;
            // Only one Y axis is allowed: once one exists, any new tag gets null, so callers must
            // check the result.
            if (axisCount >= 1)
            {
                // 追加できる目盛線がない場合終了
                return null;
            }

            // 目盛線の表示設定
            var lineStyle = LineStyle.None;
            // When execution reaches this point axisCount is 0, so the new axis gets solid major
            // gridlines, Key "Y0" and PositionTier 6 + 0 = 6.
            if (axisCount == 0)
            {
                lineStyle = LineStyle.Solid;
            }
            else
            {
                lineStyle = LineStyle.None;
            }

            // Y_AXIS軸に目盛無しY軸が追加される場合
            int positionTier;
            if (axisCount == 0)
            {
                positionTier = 0;
            }
            else
            {
                positionTier = this.PlotModel.Axes.Last().PositionTier - 5;
            }

            // ExtraGridlines draws a thickness-3 line at Y = 0, and StringFormat "0" shows the
            // labels without decimals.
            yAxis = new LinearAxis()
            {
                Position = AxisPosition.Left,
                MinorGridlineStyle = LineStyle.None,
                MajorGridlineStyle = lineStyle,
                MajorGridlineColor = OxyColor.FromRgb(228, 228, 228),
                TextColor = OxyColor.FromRgb(0, 0, 0),
                TitleColor = OxyColor.FromRgb(0, 0, 0),
                MinorGridlineThickness = 0,
                MajorGridlineThickness = 1,
                ExtraGridlines = new double[] { 0 },
                ExtraGridlineColor = OxyColor.FromRgb(228, 228, 228),
                ExtraGridlineThickness = 3,
                AxislineStyle = LineStyle.Solid,
                FontSize = 12,
                Key = "Y" + positionTier.ToString(),
                Tag = yAxisTag,
                PositionTier = 6 + positionTier,
                StringFormat = "0"
            };

            // Axisを作成
            this.PlotModel.Axes.Add(yAxis);
            // AxisYCount in the base is kept equal to the number of Y axes, that is all axes minus
            // the X axis.
            this.AxisYCount = this.PlotModel.Axes.Count - 1;

            return yAxis;
        }

        /// <summary>
        /// Y軸とLineSeriesのTagを指定して、LineSeriesを取得する
        /// </summary>
        /// <param name="yAxisTag">Y軸のタグ</param>
        /// <param name="lineTag">LineSeriesのタグ</param>
        public LineSeries GetLine(string yAxisTag, string lineTag)
        {
            var targetAxis = this.GetAxisY(yAxisTag);
            if (targetAxis == null)
            {
                // Y軸が見つからなければ終了
                return null;
            }
            // A series matches only if its Tag equals lineTag and its YAxisKey equals this axis's
            // Key, so the same line tag on another axis is a different line.
            return PlotModel.Series
                .Where(x => x is LineSeries && (string)x.Tag == lineTag && ((LineSeries)x).YAxisKey == targetAxis.Key)
                .FirstOrDefault() as LineSeries;
        }

        /// <summary>
        /// グラフ上に目盛線を引くメソッド
        /// </summary>
        /// <param name="yAxisTag">目盛線を引くY軸</param>
        /// <param name="lineTag">目盛線のタグ</param>
        /// <param name="color">目盛線のカラー</param>
        /// <param name="isBold">太線かどうか</param>
        public LineSeries AddLine(string yAxisTag, string lineTag, OxyColor color, bool isBold)
        {
            // An existing tag and axis pair returns the existing series instead of adding a
            // duplicate; an unknown Y axis gives null.
            LineSeries lineSeries = this.GetLine(yAxisTag, lineTag);
            if (lineSeries != null)
            {
                return lineSeries;
            }

            var axis = this.GetAxisY(yAxisTag);
            if (axis == null)
            {
                return null;
            }
            lineSeries = new LineSeries()
            {
                StrokeThickness = isBold ? 3 : 1,
                YAxisKey = axis.Key,
                Color = color,
                CanTrackerInterpolatePoints = false,
                Tag = lineTag
            };
            PlotModel.Series.Add(lineSeries);
            // WaveCount in the base tracks the total number of series after each add or delete.
            WaveCount = this.PlotModel.Series.Count;

            return lineSeries;
        }

        public void DeleteLine(string yAxisTag, string lineTag)
        {
            // An unknown axis or line tag makes this a no-op.
            LineSeries lineSeries = this.GetLine(yAxisTag, lineTag);
            if (lineSeries == null)
            {
                return;
            }

            PlotModel.Series.Remove(lineSeries);
            WaveCount = this.PlotModel.Series.Count;
        }

        /// <summary>
        /// 共振・反共振の線を指定した位置に表示するメソッド
        /// </summary>
        public void ShowResonanceCursor(double resonanceFreq, double antiResonancFreq)
        {
            // The lines are found by their Tag text, so Init must have run CreateResonanceCursor;
            // without them FirstOrDefault returns null and setting X throws a
            // NullReferenceException.
            var resonanceCursor = (LineAnnotation)PlotModel.Annotations.FirstOrDefault(x => x.Tag.ToString() == "LineAnnotationResonance");
            resonanceCursor.X = resonanceFreq;
            resonanceCursor.Text = $"{resonanceFreq:N2}  ";

            var antiResonancCursor = (LineAnnotation)PlotModel.Annotations.FirstOrDefault(x => x.Tag.ToString() == "LineAnnotationAntiResonance");
            antiResonancCursor.X = antiResonancFreq;
            antiResonancCursor.Text = $"{antiResonancFreq:N2}  ";

            PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// 共振・反共振の線を非表示にするメソッド
        /// </summary>
        public void HideResonanceCursor()
        {
            // Hides both lines by moving them to HideCursorPosX through the same path used to show
            // them.
            ShowResonanceCursor(HideCursorPosX, HideCursorPosX);
        }

        /// <summary>
        /// 軸を作成するメソッド
        /// </summary>
        /// <param name="axisYCount">Y軸の数</param>
        /// <param name="waveCount">波形数</param>
        /// <param name="isUseRefWave">参照波形を使用するかどうか</param>
        protected override void CreateAxisAndLine(int axisYCount, int waveCount, bool isUseRefWave)
        {
            var axes = this.PlotModel.Axes;
            // Logarithmic frequency axis, first showing 5 to GraphMaxFrequency; panning and
            // zooming stay within 0.1 to GraphMaxFrequency, and MinimumRange and MaximumRange
            // bound the visible span to between 1 and 500. Only this X axis is created here; Y
            // axes and series come from AddAxisY and AddLine.
            var axisX = new TicksLockedLogarithmicAxis()
            {
                Position = AxisPosition.Bottom,
                MinorGridlineStyle = LineStyle.Solid,
                MajorGridlineStyle = LineStyle.Solid,
                MajorGridlineColor = OxyColor.FromRgb(228, 228, 228),
                FontSize = 12,
                Minimum = 5,
                Maximum = GraphMaxFrequency,
                AbsoluteMinimum = 0.1,
                AbsoluteMaximum = GraphMaxFrequency,
                MinimumRange = 1,
                MaximumRange = 500,
                MajorGridlineThickness = 1,
                MinorGridlineThickness = 1,
            };
            // It becomes the first axis in the collection, which the count in AddAxisY and the
            // Skip(1) in PlotModel_Updated depend on.
            axes.Add(axisX);
        }

        /// <summary>
        /// グラフにカーソルを作成するメソッド
        /// </summary>
        protected override void CreateCursor()
        {
            // カーソルの線の作成(縦)
            LineAnnotation lineAnnotation1 = new LineAnnotation()
            {
                StrokeThickness = 2,
                Type = LineAnnotationType.Vertical,
                ClipByYAxis = false,
                Color = OxyColor.FromRgb(0, 128, 0),
                Tag = "lineAnnotation1",
                X = HideCursorPosX,
                TextOrientation = AnnotationTextOrientation.Horizontal,
            };

            // カーソルの線の作成(横)
            LineAnnotation lineAnnotation2 = new LineAnnotation()
            {
                StrokeThickness = 2,
                Type = LineAnnotationType.Horizontal,
                ClipByYAxis = false,
                Color = OxyColor.FromRgb(0, 128, 0),
                Tag = "lineAnnotation3",
                Y = HideCursorPosY,
                TextOrientation = AnnotationTextOrientation.Horizontal,
                TextLinePosition = 0,
                TextHorizontalAlignment = OxyPlot.HorizontalAlignment.Left,
                TextVerticalAlignment = VerticalAlignment.Bottom,
                TextMargin = 8,
            };

            // 作成したカーソルをプロパティに保存
            LineAnnotation1 = lineAnnotation1;
            // The base's LineAnnotation1 and LineAnnotation2 now refer to these objects, which the
            // cursor properties above move and relabel.
            LineAnnotation2 = lineAnnotation2;

            // 横軸カーソルのマウスイベント登録
            LineAnnotation1.MouseDown += MouseDown;
            // Only the vertical cursor receives the base's mouse handlers; the horizontal one is
            // moved here only through Cursol2Y and IsCheckedLineCursol.
            LineAnnotation1.MouseUp += MouseUp;
            LineAnnotation1.MouseMove += MouseMove;

            // 作成したカーソルをPlotModelに追加
            PlotModel.Annotations.Add(LineAnnotation1);
            // Both lines start at their hide positions, so neither is visible until a cursor
            // property places it.
            PlotModel.Annotations.Add(LineAnnotation2);
        }

        /// <summary>
        /// 共振・反共振位置を示す線を作成するメソッド
        /// </summary>
        private void CreateResonanceCursor()
        {
            // Red resonance and blue anti-resonance lines use opposite text alignments (Left and
            // Right) and both start hidden; ShowResonanceCursor finds them again by these Tag
            // strings.
            PlotModel.Annotations.Add(new LineAnnotation()
            {
                StrokeThickness = 2,
                Type = LineAnnotationType.Vertical,
                Color = OxyColor.FromRgb(255, 0, 0),
                Tag = "LineAnnotationResonance",
                TextOrientation = AnnotationTextOrientation.Horizontal,
                TextHorizontalAlignment = OxyPlot.HorizontalAlignment.Left,
                TextLinePosition = 1,
                TextPadding = 8,
                X = HideCursorPosX,
            });

            PlotModel.Annotations.Add(new LineAnnotation()
            {
                StrokeThickness = 2,
                Type = LineAnnotationType.Vertical,
                Color = OxyColor.FromRgb(0, 0, 255),
                Tag = "LineAnnotationAntiResonance",
                TextOrientation = AnnotationTextOrientation.Horizontal,
                TextHorizontalAlignment = OxyPlot.HorizontalAlignment.Right,
                TextLinePosition = 1,
                TextPadding = 8,
                X = HideCursorPosX,
            });
        }

        /// <summary>
        /// PlotModelが更新されたタイミングで実行される処理
        /// </summary>
        private void PlotModel_Updated(object sender, EventArgs e)
        {
            // 右側の軸の表示幅を一致させる
            foreach (var axis in this.PlotModel.Axes.Skip(1))
            {
                // The cast assumes every axis after the first (the X axis) is a LinearAxis, as
                // AddAxisY creates them.
                UpdateYAxisMajorStep((LinearAxis)axis);
            }
        }

        /// <summary>
        /// 左側の軸が右側の軸に物理的サイズを合わせるように軸の表示サイズを調整するメソッド
        /// </summary>
        /// <param name="axis">目盛軸</param>
        private void UpdateYAxisMajorStep(LinearAxis axis)
        {
            // Number of labels that fit: plot height divided by the font size plus 2, e.g. 280 /
            // (12 + 2) = 20.
            int displayMaxCount = (int)Math.Floor(PlotModel.PlotArea.Height / (axis.FontSize + 2));
            double maxValue = axis.ActualMaximum;
            double minValue = axis.ActualMinimum;
            // The raw step is rounded down to 1, 2 or 5 times a power of ten and never exceeds it:
            // range 0 to 740 gives 740 / 20 = 37, exponent 1, fraction 3.7, so MajorStep becomes 2
            // × 10 = 20.
            double tickStep = (maxValue - minValue) / displayMaxCount;
            double exponent = Math.Floor(Math.Log(tickStep, 10));
            double powExponent = Math.Pow(10, exponent);
            double tickFraction = tickStep / powExponent;
            axis.MajorStep = tickFraction < 2 ? powExponent : (tickFraction < 5 ? 2 * powExponent : 5 * powExponent);
        }
    }
}
