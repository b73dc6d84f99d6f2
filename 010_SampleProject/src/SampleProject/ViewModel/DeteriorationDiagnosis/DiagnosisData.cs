/*
 * Holds the statistics for the diagnosis DATA panel and an OxyPlot frequency-distribution bar
 * chart. Each property setter stores its value and raises a change notification for bindings. The
 * constructor calls InitPlotModel, which builds the chart with a hidden X axis, a Y axis, two
 * vertical red lines and one bar series. SetDistributionData depends on that build order: it takes
 * the bar series as Series[0] and the Y axis as Axes[1], and rescales the Y axis to the new
 * counts.
 */
using System;
using System.Linq;
using System.Windows;

using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using OxyPlot.Annotations;

using SampleProject.Model;
using SampleProject.Model.Logs;



namespace SampleProject.ViewModel.DeteriorationDiagnosis
{
	/// <summary>
	/// 劣化診断モニタ- ＤＡＴＡパネル用ビューモデルクラス
	/// </summary>
	public class DiagnosisData : ViewModelBase
	{
		#region フィールド

		/// <summary>診断結果</summary>
		private bool result;

		/// <summary>現在値</summary>
		private double currentValue;

		/// <summary>平均</summary>
		private double average;

		/// <summary>標準偏差</summary>
		private double standardDeviation;

		/// <summary>最頻値</summary>
		private double frequentValue;

		/// <summary>最大値</summary>
		private double maxValue;

		/// <summary>最小値</summary>
		private double minValue;

		/// <summary>度数分布 グラフ</summary>
		private PlotModel distribution;

		#endregion



		/// <summary>
		/// コンストラクタ
		/// </summary>
		public DiagnosisData()
		{
			// This must run first, because SetDistributionData reads the series and axis created
			// here.
			InitPlotModel();
		}



		#region プロパティ

		/// <summary>診断結果</summary>
		public bool Result
		{
			get { return result; }
			set
			{
				this.result = value;
				this.OnPropertyChanged(() => this.Result);
			}
		}

		/// <summary>現在値</summary>
		public double CurrentValue
		{
			get { return currentValue; }
			set
			{
				this.currentValue = value;
				this.OnPropertyChanged(() => this.CurrentValue);
			}
		}

		/// <summary>平均</summary>
		public double Average
		{
			get { return average; }
			set
			{
				this.average = value;
				this.OnPropertyChanged(() => this.Average);
			}
		}

		/// <summary>標準偏差</summary>
		public double StandardDeviation
		{
			get { return standardDeviation; }
			set
			{
				this.standardDeviation = value;
				this.OnPropertyChanged(() => this.StandardDeviation);
			}
		}

		/// <summary>最頻値</summary>
		public double FrequentValue
		{
			get { return frequentValue; }
			set
			{
				this.frequentValue = value;
				this.OnPropertyChanged(() => this.FrequentValue);
			}
		}

		/// <summary>最大値</summary>
		public double MaxValue
		{
			get { return maxValue; }
			set
			{
				this.maxValue = value;
				this.OnPropertyChanged(() => this.MaxValue);
			}
		}

		/// <summary>最小値</summary>
		public double MinValue
		{
			get { return minValue; }
			set
			{
				this.minValue = value;
				this.OnPropertyChanged(() => this.MinValue);
			}
		}

		/// <summary>度数分布 グラフ</summary>
		public PlotModel Distribution
		{
			get { return distribution; }
			set
			{
				this.distribution = value;
				this.OnPropertyChanged(() => this.Distribution);
			}
		}

		#endregion



		#region メソッド

		/// <summary>
		/// 度数分布 データセット
		/// </summary>
		/// <param name="datas">データ</param>
		public void SetDistributionData(int[] datas)
		{
			try
			{
				if (Distribution.Series[0] is LinearBarSeries series)
				{
					// Old bars are cleared, then bar i is placed at x = i + 1, so 12 counts fill x
					// = 1 to 12 within the 0 to 13 axis.
					series.Points.Clear();
					for (int i = 0; i < datas.Length; i++)
					{
						series.Points.Add(new DataPoint(i + 1, datas[i]));
					}
					// If every count is zero, the Y axis keeps its previous scale.
					if (datas.Min() != 0 || datas.Max() != 0)
					{
						// The top is the largest count plus 20%, rounded up, and the step is half
						// of that, cut to an integer. A maximum of 7 gives 8.4, so top 9 and step
						// 4; a maximum of 3 gives top 4 and step 2.
						Distribution.Axes[1].Maximum = Math.Ceiling(datas.Max() * 1.2);
						Distribution.Axes[1].MajorStep = (int)(Math.Ceiling(datas.Max() * 1.2) * 0.5);
					}
					Distribution.InvalidatePlot(true);
				}
			}
			catch (Exception ex)
			{
				// A null array, or an empty one whose Min throws after the bars were cleared, ends
				// here: the error is logged and no redraw happens.
				P7Log.Print(P7LogTypes.Exception, ex.Message, 1);
			}
		}

		/// <summary>
		/// 度数分布 グラフ初期化
		/// </summary>
		private void InitPlotModel()
		{
			// 描画線太さ
			const int thickness = 2;
			// 描画線色
			OxyColor color = OxyColor.FromRgb(255, 0, 0);

			Distribution = new PlotModel();

			// Ｘ軸（下端）
			var axisXLeft = new LinearAxis()
			{
				Position = AxisPosition.Bottom,
				IsAxisVisible = false,
				Minimum = 0,
				Maximum = 13
			};
			Distribution.Axes.Add(axisXLeft);

			// Ｙ軸（左端）
			var axisYRight = new LinearAxis()
			{
				Position = AxisPosition.Left,
				Minimum = 0,
				IsZoomEnabled = false,
				IsPanEnabled = false
			};
			// Added second, this is the Axes[1] that SetDistributionData rescales; zoom and pan
			// are off so that scale holds.
			Distribution.Axes.Add(axisYRight);

			// 答えの線
			var annotationLine1 = new LineAnnotation()
			{
				StrokeThickness = thickness,
				Color = color,
				Type = LineAnnotationType.Vertical,
				X = 1.5,
			};
			// The two red lines at 1.5 and 11.5 fall between bars 1 and 2 and between bars 11 and
			// 12.
			Distribution.Annotations.Add(annotationLine1);

			// 警告の線
			var annotationLine2 = new LineAnnotation()
			{
				StrokeThickness = thickness,
				Color = color,
				Type = LineAnnotationType.Vertical,
				X = 11.5,
			};
			Distribution.Annotations.Add(annotationLine2);

			// 棒グラフ系列
			var barSeries = new LinearBarSeries()
			{
				BarWidth = 10,
			};
			// This is the only series, read back as Series[0] by SetDistributionData.
			Distribution.Series.Add(barSeries);

			// 「Invalidate」してもタイマー実行まで遅かったのでこの関数で強制実行
			Distribution.InvalidatePlot(true);
		}

		#endregion
	}
}
