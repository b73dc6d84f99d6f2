/*
 * Holds one row of the cursor value list: a line's color and names, the values at the two cursors,
 * and the statistics between them. All values except the color and the two times arrive as
 * finished text and are fixed once the row is built.
 */
using System.Windows.Media;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// カーソル値一覧の1行(1本の線のカーソル位置の値とカーソル間の統計)
    /// </summary>
    public class CursolValue : ViewModelBase
    {
        /// <summary>
        /// Backing field for Color, the only constructor value that can change later with a change
        /// notification.
        /// </summary>
        private Brush color;

        /// <summary>
        /// Stores the strings exactly as given, with no parsing, formatting or null check, so
        /// callers decide how the numbers appear.
        /// </summary>
        public CursolValue(Brush color, string dataName, string itemName, string value1, string value2, string average, string diff, string max, string min, string stdDev)
        {
            this.color = color;
            DataName = dataName;
            ItemName = itemName;
            Value1 = value1;
            Value2 = value2;
            Average = average;
            Diff = diff;
            Max = max;
            Min = min;
            StdDev = stdDev;
        }

        /// <summary>線の色</summary>
        public Brush Color
        {
            get => color;
            set
            {
                color = value;
                // Only Color notifies; MeasureTime and TriggerTime are plain auto-properties, so
                // later writes to them do not refresh a bound view.
                OnPropertyChanged(() => Color);
            }
        }

        /// <summary>データ名</summary>
        public string DataName { get; }

        /// <summary>測定項目名</summary>
        public string ItemName { get; }

        /// <summary>カーソル1の値</summary>
        public string Value1 { get; }

        /// <summary>カーソル2の値</summary>
        public string Value2 { get; }

        /// <summary>カーソル間の平均</summary>
        public string Average { get; }

        /// <summary>カーソル2とカーソル1の差</summary>
        public string Diff { get; }

        /// <summary>カーソル間の最大</summary>
        public string Max { get; }

        /// <summary>カーソル間の最小</summary>
        public string Min { get; }

        /// <summary>カーソル間の標準偏差</summary>
        public string StdDev { get; }

        /// <summary>測定時刻</summary>
        public string MeasureTime { get; set; }

        /// <summary>トリガ時刻</summary>
        public string TriggerTime { get; set; }
    }
}
