/*
 * Keeps the state of a frequency characteristic graph: the amp being measured, the measuring and
 * servo flags, the signal choices, and the gain and phase plots. The drawn data always come from
 * the manager's FFTDatas, FFTAmpDatas and SimulationFFTDatas lists, which FrequencyDatas joins on
 * every read. UpdateProperty is the shared refresh path. Shown, connection changes, device
 * deletion, notch view changes and file drops all end in it, and it raises change notices and
 * redraws both plots. DrawFrequencyDatas first deletes lines whose data are gone, then redraws the
 * gain and phase for each remaining data set. Simulation data appear only while
 * IsViewNotchSimulationWave is true.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using OxyPlot;
using OxyPlot.Series;
using SampleProject.Model.Device;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    /// <summary>
    /// 周波数特性グラフのViewModel
    /// ※測定条件(テスト信号・入出力信号)の選択肢と、表示する測定データ(測定・ファイル・シミュレーション)を保持する
    /// </summary>
    public class FrequencyCharacteristicGraphVm : PageVmBase, IDeviceConnectionChanged
    {
        #region Field

        // ゲイン・位相のY軸のタグ
        private const string GainAxisTag = "Gain";
        /// <summary>
        /// The constructor adds the Y axes under these tags, and DrawFrequencyDatas adds and
        /// deletes lines under the same tags, so all of them must match.
        /// </summary>
        private const string PhaseAxisTag = "Phase";

        // 掃引値をバインドするか
        private readonly bool isBindingSweepValues;

        // 負荷変動抑制機能のページで使うか
        private readonly bool isLoadFluctuationSuppression;

        private ServoAmp selectedAmp;
        private bool isFrequencyMeasuring;
        private bool isFFTServoOn;
        private bool isAutoServoOn;
        private bool isMeasuringAtManualServoOn;
        private bool isExpandFrequencyDisplaySetting;
        private bool isViewNotchSimulationWave;
        private KeyValuePair<string, FftSelectTestSignals> selectedSelectTestSignal;
        private KeyValuePair<string, FftInputSignals> selectedInputSignal;
        private KeyValuePair<string, FftOutputSignals> selectedOutput1Signal;
        private KeyValuePair<string, FftOutputSignals> selectedOutput2Signal;

        // 表示中のパラメータ比較ダイアログ
        private ParameterCompareFFTDialogVm parameterCompareDialog;

        #endregion

        #region Constructor

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="isBindingSweepValues">掃引値をバインドするか</param>
        /// <param name="isLoadFluctuationSuppression">負荷変動抑制機能のページで使うか</param>
        public FrequencyCharacteristicGraphVm(bool isBindingSweepValues, bool isLoadFluctuationSuppression)
        {
            // Both flags are readonly and fixed for the life of the object.
            this.isBindingSweepValues = isBindingSweepValues;
            this.isLoadFluctuationSuppression = isLoadFluctuationSuppression;
            // Each plot is initialized before its Y axis is added. DrawLine later adds lines under
            // the same tag.
            this.GainData.Init();
            this.GainData.AddAxisY(GainAxisTag);
            this.PhaseData.Init();
            this.PhaseData.AddAxisY(PhaseAxisTag);
        }

        #endregion

        #region Event

        /// <summary>
        /// FFT測定用のサーボON/OFFが変わった時のイベント
        /// </summary>
        public event EventHandler FFTServoChanged;

        #endregion

        #region Property

        /// <summary>
        /// 掃引値をバインドするか
        /// </summary>
        public bool IsBindingSweepValues => this.isBindingSweepValues;

        /// <summary>
        /// 負荷変動抑制機能のページで使うか
        /// </summary>
        public bool IsLoadFluctuationSuppression => this.isLoadFluctuationSuppression;

        /// <summary>
        /// このグラフを持つ上位ページのViewModel
        /// </summary>
        public PageVmBase CurrentParentVm { get; set; }

        /// <summary>
        /// 測定対象のアンプ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            // This setter and most others here raise a notice even when the value is unchanged.
            get { return this.selectedAmp; }
            set
            {
                this.selectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
            }
        }

        /// <summary>
        /// 表示する周波数特性データ(測定・ファイル・シミュレーション)
        /// </summary>
        public IEnumerable<FrequencyData> FrequencyDatas =>
            PanatermManager.Instance.FFTDatas
                .Concat(PanatermManager.Instance.FFTAmpDatas)
                .Concat(PanatermManager.Instance.SimulationFFTDatas);

        /// <summary>
        /// ゲインのグラフ
        /// </summary>
        public FrequencyCharacteristicPlot GainData { get; } = new FrequencyCharacteristicPlot(false, false);

        /// <summary>
        /// 位相のグラフ
        /// </summary>
        public FrequencyCharacteristicPlot PhaseData { get; } = new FrequencyCharacteristicPlot(false, false);

        /// <summary>
        /// 測定中か
        /// </summary>
        public bool IsFrequencyMeasuring
        {
            get { return this.isFrequencyMeasuring; }
            set
            {
                this.isFrequencyMeasuring = value;
                this.OnPropertyChanged(() => this.IsFrequencyMeasuring);
            }
        }

        /// <summary>
        /// FFT測定のためにサーボONしているか
        /// </summary>
        public bool IsFFTServoOn
        {
            get { return this.isFFTServoOn; }
            set
            {
                // Unlike the other setters, this one returns early on an unchanged value, so
                // FFTServoChanged fires only on a real change. Setting false twice raises the
                // event at most once.
                if (this.isFFTServoOn == value)
                {
                    return;
                }

                this.isFFTServoOn = value;
                this.OnPropertyChanged(() => this.IsFFTServoOn);
                // The event is raised after the property notice, and it is skipped when no handler
                // is attached.
                this.FFTServoChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// 測定開始時に自動でサーボONするか
        /// </summary>
        public bool IsAutoServoOn
        {
            get { return this.isAutoServoOn; }
            set
            {
                this.isAutoServoOn = value;
                this.OnPropertyChanged(() => this.IsAutoServoOn);
            }
        }

        /// <summary>
        /// 手動サーボONで測定中か
        /// </summary>
        public bool IsMeasuringAtManualServoOn
        {
            get { return this.isMeasuringAtManualServoOn; }
            set
            {
                this.isMeasuringAtManualServoOn = value;
                this.OnPropertyChanged(() => this.IsMeasuringAtManualServoOn);
            }
        }

        /// <summary>
        /// 表示設定欄を展開しているか
        /// </summary>
        public bool IsExpandFrequencyDisplaySetting
        {
            get { return this.isExpandFrequencyDisplaySetting; }
            set
            {
                this.isExpandFrequencyDisplaySetting = value;
                this.OnPropertyChanged(() => this.IsExpandFrequencyDisplaySetting);
            }
        }

        /// <summary>
        /// ノッチフィルタのシミュレーション波形を表示するか
        /// </summary>
        public bool IsViewNotchSimulationWave
        {
            get { return this.isViewNotchSimulationWave; }
            // The setter is private, so the flag changes only through
            // SetNotchSimulationWaveViewState, which always follows with a redraw.
            private set
            {
                this.isViewNotchSimulationWave = value;
                this.OnPropertyChanged(() => this.IsViewNotchSimulationWave);
            }
        }

        /// <summary>
        /// テスト信号の選択肢
        /// </summary>
        public ObservableCollection<KeyValuePair<string, FftSelectTestSignals>> SelectTestSignals { get; } = new ObservableCollection<KeyValuePair<string, FftSelectTestSignals>>();

        /// <summary>
        /// 入力信号の選択肢
        /// </summary>
        public ObservableCollection<KeyValuePair<string, FftInputSignals>> InputSignals { get; } = new ObservableCollection<KeyValuePair<string, FftInputSignals>>();

        /// <summary>
        /// 出力信号の選択肢
        /// </summary>
        public ObservableCollection<KeyValuePair<string, FftOutputSignals>> OutputSignals { get; } = new ObservableCollection<KeyValuePair<string, FftOutputSignals>>();

        /// <summary>
        /// 選択中のテスト信号
        /// </summary>
        public KeyValuePair<string, FftSelectTestSignals> SelectedSelectTestSignal
        {
            get { return this.selectedSelectTestSignal; }
            set
            {
                this.selectedSelectTestSignal = value;
                this.OnPropertyChanged(() => this.SelectedSelectTestSignal);
            }
        }

        /// <summary>
        /// 選択中の入力信号
        /// </summary>
        public KeyValuePair<string, FftInputSignals> SelectedInputSignal
        {
            get { return this.selectedInputSignal; }
            set
            {
                this.selectedInputSignal = value;
                this.OnPropertyChanged(() => this.SelectedInputSignal);
            }
        }

        /// <summary>
        /// 選択中の出力信号1
        /// </summary>
        public KeyValuePair<string, FftOutputSignals> SelectedOutput1Signal
        {
            get { return this.selectedOutput1Signal; }
            set
            {
                this.selectedOutput1Signal = value;
                this.OnPropertyChanged(() => this.SelectedOutput1Signal);
            }
        }

        /// <summary>
        /// 選択中の出力信号2
        /// </summary>
        public KeyValuePair<string, FftOutputSignals> SelectedOutput2Signal
        {
            get { return this.selectedOutput2Signal; }
            set
            {
                this.selectedOutput2Signal = value;
                this.OnPropertyChanged(() => this.SelectedOutput2Signal);
            }
        }

        #endregion

        #region Method

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public override void Shown()
        {
            // Showing the page does nothing beyond a full refresh.
            this.UpdateProperty();
        }

        /// <summary>
        /// 表示内容を更新する
        /// </summary>
        public void UpdateProperty()
        {
            // FrequencyDatas is computed again on each read, so announcing it lets bindings see
            // items added to or removed from the manager's lists.
            this.OnPropertyChanged(() => this.SelectedAmp);
            this.OnPropertyChanged(() => this.FrequencyDatas);
            this.DrawFrequencyDatas();
        }

        /// <summary>
        /// パラメータ変更時に測定条件の選択肢を更新する
        /// </summary>
        public void UpdateChoicesOnParameters()
        {
            // This only raises notices. The choice collections themselves are not rebuilt here.
            this.OnPropertyChanged(() => this.SelectTestSignals);
            this.OnPropertyChanged(() => this.InputSignals);
            this.OnPropertyChanged(() => this.OutputSignals);
        }

        /// <summary>
        /// 接続状態が変わった時の処理(測定対象がオフラインになったら測定を止める)
        /// </summary>
        /// <param name="devs">接続状態が変わったアンプ</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Measuring stops only when the selected amp is among the changed amps and is now
            // offline. Clearing IsFFTServoOn also raises FFTServoChanged if it was on. The refresh
            // below runs in every case.
            if (this.SelectedAmp != null && devs.Contains(this.SelectedAmp) && !this.SelectedAmp.IsOnline)
            {
                this.IsFrequencyMeasuring = false;
                this.IsFFTServoOn = false;
            }

            this.UpdateProperty();
        }

        /// <summary>
        /// アンプ削除時にそのアンプの測定データを消す
        /// </summary>
        /// <param name="deleteDevice">削除したアンプ</param>
        /// <param name="isNeedRenumberAxis">軸番号を振り直すか</param>
        public void UpdateOnDeleteDevice(ServoAmp deleteDevice, bool isNeedRenumberAxis)
        {
            // アンプから読み出したデータは測定対象のアンプのもの
            if (this.SelectedAmp == deleteDevice)
            {
                // The whole FFTAmpDatas list and the selection are cleared, while FFTDatas and
                // SimulationFFTDatas are kept.
                PanatermManager.Instance.FFTAmpDatas.Clear();
                this.SelectedAmp = null;
            }

            this.UpdateProperty();
        }

        /// <summary>
        /// ノッチフィルタのシミュレーション波形の表示状態を設定する
        /// </summary>
        /// <param name="isView">表示するか</param>
        public void SetNotchSimulationWaveViewState(bool isView)
        {
            // The flag is set before the refresh, so the redraw already includes or drops the
            // simulation data.
            this.IsViewNotchSimulationWave = isView;
            this.UpdateProperty();
        }

        /// <summary>
        /// パラメータ比較ダイアログを閉じる
        /// </summary>
        public void CloseParameterCompareDialog()
        {
            // The dialog and its close delegate may each be null. The field is cleared either way,
            // so a second call does nothing.
            this.parameterCompareDialog?.CloseDialogWindow?.Invoke(this.parameterCompareDialog);
            this.parameterCompareDialog = null;
        }

        /// <summary>
        /// ドロップされた周波数特性ファイルを読み込む
        /// </summary>
        /// <param name="filePaths">ファイルパス</param>
        public void DropMesasurementFile(string[] filePaths)
        {
            // Each path is handled on its own. A failed file shows a message and the loop moves
            // on, so one bad file does not stop the rest.
            foreach (var path in filePaths)
            {
                // Only the frequency data are kept, and the other outputs are discarded.
                var result = FcdFileIO.LoadFcd7File(path, out FrequencyData freqData, out _, out _, out _, out _);
                // A Success result with null data is also treated as a failure. It falls to the
                // default case, which shows the generic read error.
                if (result != FileLoadResult.Success || freqData == null)
                {
                    string message;
                    switch (result)
                    {
                        case FileLoadResult.NonProductNoError: message = Resources.MsgErrorCannotReadFileForProductNoError; break;
                        case FileLoadResult.AcessDeniedError: message = Resources.MsgErrorCannotReadFileForAcessDeniedError; break;
                        case FileLoadResult.DataBlankError: message = Resources.MsgErrorNoReadData; break;
                        default: message = Resources.MsgErrorCannotReadFileForAnotherError; break;
                    }

                    // Only the file name, not the full path, is added on a new line. No message
                    // appears if ShowMessageDialog is unset.
                    this.ShowMessageDialog?.Invoke(message + Environment.NewLine + Path.GetFileName(path), MessageTypes.Error);
                    continue;
                }

                // Loaded data go into FFTDatas, which makes them part of FrequencyDatas.
                PanatermManager.Instance.FFTDatas.Add(freqData);
            }

            // A single refresh runs after all files, whether or not any of them loaded.
            this.UpdateProperty();
        }

        /// <summary>
        /// 表示するデータのゲインと位相を周波数ごとに描く(シミュレーション波形は表示する時だけ)
        /// </summary>
        private void DrawFrequencyDatas()
        {
            // Simulation data are left out unless the notch simulation view is on. Turning the
            // view off therefore removes their lines in the next step.
            List<FrequencyData> datas = this.FrequencyDatas
                .Where(x => this.IsViewNotchSimulationWave || x.Type != WaveGraphicData.DataType.Simulation)
                .ToList();
            // Each plot is paired with its axis tag, so one loop cleans up both plots.
            foreach (var (plot, axisTag) in new[] { (this.GainData, GainAxisTag), (this.PhaseData, PhaseAxisTag) })
            {
                // Lines whose tag matches no current data set are deleted. ToList copies the tags
                // first, so Series is not changed while it is being enumerated.
                foreach (string lineTag in plot.PlotModel.Series.Select(x => (string)x.Tag).Where(x => !datas.Any(d => d.LineTag == x)).ToList())
                {
                    plot.DeleteLine(axisTag, lineTag);
                }
            }

            // Each data set draws its Gain1List and Phase1List in the same color, taken from its
            // LineColor.
            foreach (FrequencyData data in datas)
            {
                OxyColor color = OxyColor.FromArgb(data.LineColor.A, data.LineColor.R, data.LineColor.G, data.LineColor.B);
                DrawLine(this.GainData, GainAxisTag, data, data.Gain1List, color);
                DrawLine(this.PhaseData, PhaseAxisTag, data, data.Phase1List, color);
            }

            // Both plots are invalidated once, after all lines are done.
            this.GainData.PlotModel.InvalidatePlot(true);
            this.PhaseData.PlotModel.InvalidatePlot(true);
        }

        /// <summary>
        /// 1つのデータの値を周波数ごとに描く
        /// </summary>
        private static void DrawLine(FrequencyCharacteristicPlot plot, string axisTag, FrequencyData data, List<double> values, OxyColor color)
        {
            // The points are cleared before filling, so the line reflects only the current values.
            LineSeries line = plot.AddLine(axisTag, data.LineTag, color, data.IsBold);
            line.Points.Clear();
            // Only the length of the shorter list is used. For example, 100 frequencies and 98
            // gain values give 98 points.
            for (int i = 0; i < Math.Min(data.FreqList.Count, values.Count); i++)
            {
                line.Points.Add(new DataPoint(data.FreqList[i], values[i]));
            }
        }

        #endregion
    }
}
