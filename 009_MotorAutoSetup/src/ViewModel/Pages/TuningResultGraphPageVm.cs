/*
 * Keeps private lists of the current and frequency lines for every column shown on the tuning
 * results graph, and publishes copies of them. The manager's events carry no column. Each handler
 * asks GetColumnWaveData for the column concerned, builds its lines with Step2GraphPageVm's
 * builders, and finds them later by the column's Index in their tags. Change clears the lines and
 * adds the current column, Add and Delete add or remove one column, and the colour events update
 * line or axis colours.
 */
using MotorAutoSetup.Model;
using OxyPlot;
using SolveRex.ViewModel;
using System.Collections.Generic;
using System.Linq;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// Graphs of the tuning results page: the waves of every column whose check box is on. The
    /// manager's graph events say which column's wave (GetColumnWaveData) to add, remove or
    /// recolour.
    /// </summary>
    public class TuningResultGraphPageVm : ViewModelBase
    {
        /// <summary>
        /// Working lists; the view sees only the copies made in Publish.
        /// </summary>
        private readonly List<CurrentGraphLineData> lines = new List<CurrentGraphLineData>();
        private readonly List<CurrentGraphLineData> frequencyLines = new List<CurrentGraphLineData>();
        private bool isAutoScale;
        private bool isOverlay;

        public TuningResultGraphPageVm(bool isAutoScale)
        {
            this.isAutoScale = isAutoScale;
            var manager = MotorAutoSetupManager.Instance;
            manager.ReceiveChangeGraphDataEventHandler -= this.ChangeGraphData;
            manager.ReceiveChangeGraphDataEventHandler += this.ChangeGraphData;
            manager.ReceiveAddGraphDataEventHandler -= this.AddGraphData;
            manager.ReceiveAddGraphDataEventHandler += this.AddGraphData;
            manager.ReceiveDeleteGraphDataEventHandler -= this.DeleteGraphData;
            manager.ReceiveDeleteGraphDataEventHandler += this.DeleteGraphData;
            manager.YaxisColorChangeDataEventHandler -= this.ChangeAxisColor;
            manager.YaxisColorChangeDataEventHandler += this.ChangeAxisColor;
            manager.LineColorChangeDataEventHandler -= this.ChangeLineColor;
            manager.LineColorChangeDataEventHandler += this.ChangeLineColor;
            manager.UpdateGraphDataEventHandler -= this.Publish;
            manager.UpdateGraphDataEventHandler += this.Publish;
        }

        public bool IsOverlay
        {
            get { return this.isOverlay; }
            set { this.isOverlay = value; this.OnPropertyChanged(() => this.IsOverlay); }
        }

        public bool IsAutoScale
        {
            get { return this.isAutoScale; }
            set { this.isAutoScale = value; this.OnPropertyChanged(() => this.IsAutoScale); }
        }

        public List<CurrentGraphLineData> CurrentLines { get; private set; } = new List<CurrentGraphLineData>();

        public List<CurrentGraphLineData> FrequencyLines { get; private set; } = new List<CurrentGraphLineData>();

        /// <summary>Y軸の色 (実電流、指令電流)</summary>
        public OxyColor[] AxisColors { get; private set; }

        /// <summary>
        /// Clears both lists, then adds the column the manager reports now, so at most that
        /// column's lines remain.
        /// </summary>
        private void ChangeGraphData()
        {
            this.lines.Clear();
            this.frequencyLines.Clear();
            this.AddGraphData();
        }

        private void AddGraphData()
        {
            var wave = MotorAutoSetupManager.Instance.GetColumnWaveData();
            // A column whose real-current line is already present is not added a second time.
            if (wave == null || this.lines.Any(l => l.CompTag(CurrentGraphLineData.Code.Lreal, wave.Index)))
            {
                return;
            }
            this.lines.AddRange(Step2GraphPageVm.CreateCurrentLines(wave, wave.Index));
            foreach (var line in Step2GraphPageVm.CreateFrequencyLines(wave))
            {
                // The builder leaves frequency lines untagged, so they are given the column's
                // Lreal tag, which DeleteGraphData matches.
                line.SetTag(CurrentGraphLineData.Code.Lreal, wave.Index);
                this.frequencyLines.Add(line);
            }
            this.Publish();
        }

        private void DeleteGraphData()
        {
            var wave = MotorAutoSetupManager.Instance.GetColumnWaveData();
            if (wave == null)
            {
                return;
            }
            // Current lines match on either their real or their command tag, and frequency lines
            // only on the Lreal tag set in AddGraphData. Example: deleting column 2 removes
            // Lreal_2 and Lcommand_2 together with that column's gain and phase lines.
            this.lines.RemoveAll(l => l.CompTag(CurrentGraphLineData.Code.Lreal, wave.Index) || l.CompTag(CurrentGraphLineData.Code.Lcommand, wave.Index));
            this.frequencyLines.RemoveAll(l => l.CompTag(CurrentGraphLineData.Code.Lreal, wave.Index));
            this.Publish();
        }

        private void ChangeAxisColor()
        {
            this.AxisColors = MotorAutoSetupManager.Instance.GetYAxisColor();
            this.OnPropertyChanged(() => this.AxisColors);
        }

        private void ChangeLineColor()
        {
            var wave = MotorAutoSetupManager.Instance.GetColumnWaveData();
            if (wave == null)
            {
                return;
            }
            // Only current lines are recoloured; the frequency lines keep the colours they were
            // built with.
            foreach (var line in this.lines.Where(l => l.CompTag(CurrentGraphLineData.Code.Lreal, wave.Index)))
            {
                line.LineColor = wave.RealColor;
            }
            foreach (var line in this.lines.Where(l => l.CompTag(CurrentGraphLineData.Code.Lcommand, wave.Index)))
            {
                line.LineColor = wave.CommandColor;
            }
            this.Publish();
        }

        private void Publish()
        {
            // ToList gives the view new list objects each time, so later edits to the working
            // lists do not change what it already holds.
            this.CurrentLines = this.lines.ToList();
            this.FrequencyLines = this.frequencyLines.ToList();
            this.OnPropertyChanged(() => this.CurrentLines);
            this.OnPropertyChanged(() => this.FrequencyLines);
        }
    }
}
