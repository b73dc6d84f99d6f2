/*
 * View-model data for the tuning results grid. MASDataGridRowItem holds a label and one
 * MASDataGridItem per column. Each item carries its shown text, flags for comparison and
 * difference, and a line colour. Setting the colour also raises the change of ColorBrush, which is
 * rebuilt from the colour on every read.
 */
using OxyPlot;
using SolveRex.ViewModel;
using System.Collections.ObjectModel;
using System.Windows.Media;

namespace MotorAutoSetup.ViewModel.Items
{
    /// <summary>
    /// One cell of the tuning results grid.
    /// </summary>
    public class MASDataGridItem : ViewModelBase
    {
        private string displayValue = string.Empty;
        private bool enables = true;
        private bool diff;
        private Color lineColor = Colors.Transparent;

        public string DisplayValue
        {
            get { return this.displayValue; }
            set { this.displayValue = value; this.OnPropertyChanged(() => this.DisplayValue); }
        }

        /// <summary>比較対象のセルか</summary>
        public bool Enables
        {
            get { return this.enables; }
            set { this.enables = value; this.OnPropertyChanged(() => this.Enables); }
        }

        /// <summary>差分があるか</summary>
        public bool Diff
        {
            get { return this.diff; }
            set { this.diff = value; this.OnPropertyChanged(() => this.Diff); }
        }

        /// <summary>線色セルの色</summary>
        public Color LineColor
        {
            get { return this.lineColor; }
            set
            {
                this.lineColor = value;
                this.OnPropertyChanged(() => this.LineColor);
                // ColorBrush has no field of its own, so its change must be raised here, or a view
                // bound to it keeps the old brush.
                this.OnPropertyChanged(() => this.ColorBrush);
            }
        }

        /// <summary>セルの背景</summary>
        public Brush ColorBrush { get { return new SolidColorBrush(this.LineColor); } }

        public void SetGraphColor(OxyColor color)
        {
            // OxyPlot and WPF colours carry the same ARGB bytes, so a graph colour converts
            // directly. Going through LineColor raises both notifications.
            this.LineColor = Color.FromArgb(color.A, color.R, color.G, color.B);
        }
    }

    /// <summary>
    /// One row of the tuning results grid: its label and one cell per column.
    /// </summary>
    public class MASDataGridRowItem
    {
        /// <summary>
        /// -1, -1 stand for a row built without an assort and number.
        /// </summary>
        public MASDataGridRowItem()
            : this(-1, -1)
        {
        }

        public MASDataGridRowItem(int assort, int no)
        {
            this.Assort = assort;
            this.No = no;
        }

        public int Assort { get; private set; }
        public int No { get; private set; }
        public string RowLabel { get; set; }
        public ObservableCollection<MASDataGridItem> MASDataGridItems { get; set; } = new ObservableCollection<MASDataGridItem>();
    }
}
