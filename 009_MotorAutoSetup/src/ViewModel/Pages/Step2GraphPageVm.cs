/*
 * Builds line data for two graphs from a WaveGraphics. The current lines come from its waves 0 and
 * 1 and the frequency lines from its gain and phase lists, coloured with its real and command
 * colours. The instance reads the connected amplifier's WaveGraphics when it is created and again
 * whenever the amplifier reports that a measurement ended. TuningResultGraphPageVm also uses the
 * static builders for other columns.
 */
using MotorAutoSetup.Model;
using OxyPlot;
using SolveRex.ViewModel;
using System.Collections.Generic;
using System.Windows;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// Graphs of the connected amplifier's last measurement: the command current response
    /// (real and command current over time) and the frequency response (gain and phase).
    /// </summary>
    public class Step2GraphPageVm : ViewModelBase
    {
        private bool isOverlay;
        private bool isAutoScale;

        public Step2GraphPageVm(bool isAutoScale)
        {
            this.isAutoScale = isAutoScale;
            var amp = MotorAutoSetupManager.Instance.ServoAmp;
            amp.ReceiveMeasuringEventHandler -= this.ReceiveMeasuringEvent;
            amp.ReceiveMeasuringEventHandler += this.ReceiveMeasuringEvent;
            // Drawn at once, so the page shows the last measurement before a new one runs.
            this.UpdateGraph();
        }

        public bool IsOverlay
        {
            get { return this.isOverlay; }
            set { this.isOverlay = value; this.OnPropertyChanged(() => this.IsOverlay); }
        }

        /// <summary>軸の自動設定 (false は 0 基準の固定)</summary>
        public bool IsAutoScale
        {
            get { return this.isAutoScale; }
            set { this.isAutoScale = value; this.OnPropertyChanged(() => this.IsAutoScale); }
        }

        public List<CurrentGraphLineData> CurrentLines { get; private set; } = new List<CurrentGraphLineData>();

        public List<CurrentGraphLineData> FrequencyLines { get; private set; } = new List<CurrentGraphLineData>();

        /// <summary>
        /// Read live from the amplifier; UpdateGraph raises its change so the view reads it again.
        /// </summary>
        public string Overshoot { get { return MotorAutoSetupManager.Instance.ServoAmp.WaveGraphics.OvershootValue; } }

        /// <summary>
        /// 接続中アンプの計測結果でグラフを作り直す
        /// </summary>
        public void UpdateGraph()
        {
            var wave = MotorAutoSetupManager.Instance.ServoAmp.WaveGraphics;
            // Index 0 is used for the tags, since this page shows only one set of lines.
            this.CurrentLines = CreateCurrentLines(wave, 0);
            this.FrequencyLines = CreateFrequencyLines(wave);
            // The lists are replaced rather than changed, so the view needs these notifications to
            // redraw.
            this.OnPropertyChanged(() => this.CurrentLines);
            this.OnPropertyChanged(() => this.FrequencyLines);
            this.OnPropertyChanged(() => this.Overshoot);
        }

        /// <summary>
        /// 実電流、指令電流の線 (タグは Lreal_n, Lcommand_n)
        /// </summary>
        public static List<CurrentGraphLineData> CreateCurrentLines(WaveGraphics wave, int index)
        {
            var real = new CurrentGraphLineData { Title = Properties.Resources.YAxisRealCurrent, LineColor = wave.RealColor, AxisColor = wave.RealColor };
            // Wave 0 is the real current and wave 1 the command current. Each line gets a Y-axis
            // tag and a line tag with the same index, and TuningResultGraphPageVm matches those
            // line tags to find a column's lines.
            real.CurrentGraphPointList = wave.GetWave(0);
            real.SetTag(CurrentGraphLineData.Code.Yreal, index);
            real.SetTag(CurrentGraphLineData.Code.Lreal, index);
            var command = new CurrentGraphLineData { Title = Properties.Resources.YAxisCommandCurrent, LineColor = wave.CommandColor, AxisColor = wave.CommandColor };
            command.CurrentGraphPointList = wave.GetWave(1);
            command.SetTag(CurrentGraphLineData.Code.Ycommand, index);
            command.SetTag(CurrentGraphLineData.Code.Lcommand, index);
            return new List<CurrentGraphLineData> { real, command };
        }

        /// <summary>
        /// ゲイン、位相の線
        /// </summary>
        public static List<CurrentGraphLineData> CreateFrequencyLines(WaveGraphics wave)
        {
            // The frequency lines get no tags here, so a caller that must find them again has to
            // tag them itself.
            return new List<CurrentGraphLineData>
            {
                new CurrentGraphLineData { Title = "Gain [dB]", LineColor = wave.RealColor, AxisColor = wave.RealColor, CurrentGraphPointList = wave.GainList },
                new CurrentGraphLineData { Title = "Phase [deg]", LineColor = wave.CommandColor, AxisColor = wave.CommandColor, CurrentGraphPointList = wave.PhaseList },
            };
        }

        private void ReceiveMeasuringEvent(object sender, ServoAmp.MeasuringStatus status)
        {
            // Only the end of a measurement redraws. The redraw goes through the dispatcher so the
            // lists are replaced on the UI thread, and it is skipped once Application.Current is
            // gone.
            if (status == ServoAmp.MeasuringStatus.End)
            {
                Application.Current?.Dispatcher.Invoke(this.UpdateGraph);
            }
        }
    }
}
