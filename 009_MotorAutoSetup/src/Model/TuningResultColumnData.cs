using System;
using System.ComponentModel;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// One column of the tuning results grid: one set of setup data, whether it is shown, and
    /// whether its wave is drawn on the graph.
    /// </summary>
    public class TuningResultColumnData : INotifyPropertyChanged
    {
        private bool isSelected;

        public TuningResultColumnData(MASFileData masFileData, bool visibility)
        {
            this.MASFileData = masFileData;
            this.Visibility = visibility;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public MASFileData MASFileData { get; private set; }

        public string ColumnName { get { return this.MASFileData.FileName; } }

        /// <summary>列を表示するか</summary>
        public bool Visibility { get; set; }

        /// <summary>
        /// グラフ表示するか。変わったときは UpdateColumnDataEvent でグラフを更新する。
        /// </summary>
        public bool IsSelected
        {
            get { return this.isSelected; }
            set
            {
                if (this.isSelected == value)
                {
                    return;
                }
                this.isSelected = value;
                this.PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(this.IsSelected)));
                this.UpdateColumnDataEvent?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>グラフ更新処理</summary>
        public EventHandler UpdateColumnDataEvent { get; set; }
    }
}
