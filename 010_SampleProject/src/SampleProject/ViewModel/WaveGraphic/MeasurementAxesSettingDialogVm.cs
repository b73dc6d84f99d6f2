/*
 * Lets the user pick which servo amps take part in a multi-axis waveform measurement, using one
 * checkbox per amp and a three-state select-all box. Each DeviceSelectInfo starts from its amp's
 * current target flag and calls back into the dialog whenever its selection changes. That callback
 * recomputes IsAllSelect as true, false or mixed (null). Setting IsAllSelect pushes a true or
 * false value down to every amp entry. The choices are written back to the amps only when OK is
 * pressed.
 */
using System.Collections.Generic;
using System.Linq;

using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.ViewModel.Dialogs;

using PT = SampleProject.Properties.Resources;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 波形グラフマルチ軸測定の設定ダイアログビューモデル
    /// </summary>
    public class MeasurementAxesSettingDialogVm : DialogVmBase
    {
        /// <summary>
        /// サーボアンプのデバイス選択状態情報クラス
        /// </summary>
        public class DeviceSelectInfo : ViewModelBase
        {
            /// <summary>
            /// デバイス選択が変更されたときのデリゲート
            /// </summary>
            public delegate void ChangeDeviceSelect();

            /// <summary>
            /// 対象のサーボアンプ
            /// </summary>
            public ServoAmp ServoAmp { get; private set; }

            private bool isSelected;
            /// <summary>
            /// 使用状態
            /// </summary>
            public bool IsSelected
            {
                get
                {
                    return this.isSelected;
                }
                set
                {
                    // The field is stored before the callback runs, so the dialog's handler reads
                    // the new value when it recomputes the select-all state.
                    this.isSelected = value;
                    // The handler is still null while the constructor runs, because the object
                    // initializer assigns it only after the constructor returns.
                    if (this.ChangeDeviceSelectEvent != null)
                    {
                        this.ChangeDeviceSelectEvent();
                    }
                    this.OnPropertyChanged(() => this.IsSelected);
                }
            }

            /// <summary>
            /// デバイス選択が変更されたときのイベント
            /// </summary>
            public ChangeDeviceSelect ChangeDeviceSelectEvent { get; set; }

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="amp">表示するサーボアンプ情報</param>
            public DeviceSelectInfo(ServoAmp amp)
            {
                this.ServoAmp = amp;
                this.IsSelected = amp.IsWaveGraphMeasurementTarget;
            }

            /// <summary>
            /// 選択状況を反映
            /// </summary>
            public void ReflectSelection()
            {
                // The only place that writes the selection back to the amp. Closing without OK
                // leaves the amps unchanged.
                this.ServoAmp.IsWaveGraphMeasurementTarget = this.isSelected;
            }
        }

        /// <summary>
        /// 接続アンプのリスト
        /// </summary>
        public List<DeviceSelectInfo> TargetDeviceList { get; } = new List<DeviceSelectInfo>();

        /// <summary>
        /// ダイアログのタイトル
        /// </summary>
        public string Title
        {
            get
            {
                return PT.MultiAxisMeasureSetup;
            }
        }

        /// <summary>
        /// OKボタンが実行可能か
        /// </summary>
        public bool CanExecuteOkCommand
        {
            get
            {
                // OK is possible only while at least one amp is selected, so an empty amp list can
                // never be confirmed.
                return this.TargetDeviceList.Where(x => x.IsSelected).Count() > 0;
            }
        }

        /// <summary>
        /// Null stands for a mixed selection, where some amps are selected and some are not.
        /// </summary>
        private bool? isAllSelect = null;

        /// <summary>
        /// 全選択の変更中に設定される次の値
        /// </summary>
        private bool? isNextAllSelect = null;

        /// <summary>
        /// アンプの全選択
        /// </summary>
        public bool? IsAllSelect
        {
            get
            {
                return this.isAllSelect;
            }
            set
            {
                if (this.isAllSelect != value)
                {
                    // Storing the target value first makes isNextAllSelect differ from isAllSelect
                    // during the loop below. Each per-amp callback therefore returns early instead
                    // of recomputing. For example, going from false to true, every callback sees
                    // true against false and does nothing, and isAllSelect becomes true
                    // afterwards.
                    this.isNextAllSelect = value;
                    if (value != null)
                    {
                        // A null value, which comes from the handler for a mixed state, is not
                        // pushed down to the amps.
                        this.TargetDeviceList.ForEach(x => x.IsSelected = value.Value);
                    }
                    this.isAllSelect = value;
                    this.OnPropertyChanged(() => this.IsAllSelect);
                }
                // Raised even when the value did not change. The handler reassigns IsAllSelect
                // after each single click, so this keeps the OK state current.
                this.OnPropertyChanged(() => this.CanExecuteOkCommand);
            }
        }

        /// <summary>
        /// OKボタンのコマンド
        /// </summary>
        public DelegateCommand OkCommand { get; private set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MeasurementAxesSettingDialogVm(List<ServoAmp> amps)
        {
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);

            foreach (var amp in amps)
            {
                this.TargetDeviceList.Add(new DeviceSelectInfo(amp)
                {
                    ChangeDeviceSelectEvent = this.ChangeDeviceSelectEvent
                });
            }
            // Computes the first select-all state from the amps' current flags. For example, if
            // every amp is already a target, IsAllSelect starts as true.
            this.ChangeDeviceSelectEvent();
        }

        /// <summary>
        /// OKボタンの押下イベント
        /// </summary>
        /// <param name="obj">コマンドパラメータ</param>
        private void ExecuteOkCommand(object obj)
        {
            foreach (var dev in this.TargetDeviceList)
            {
                dev.ReflectSelection();
            }

            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// デバイスの選択が変更されたときのハンドラ
        /// </summary>
        private void ChangeDeviceSelectEvent()
        {
            // Skips the recomputation while a select-all change is still being applied to the
            // amps.
            if (this.isNextAllSelect != this.isAllSelect)
            {
                return;
            }

            // Two amps with one selected leave both flags false, which gives null. An empty list
            // leaves totalSelect true, which gives true.
            var totalSelect = true;
            var totalNotSelect = true;
            foreach (var dev in this.TargetDeviceList)
            {
                totalSelect = totalSelect && dev.IsSelected;
                totalNotSelect = totalNotSelect && (!dev.IsSelected);
            }

            if (totalSelect)
            {
                this.IsAllSelect = true;
            }
            else if (totalNotSelect)
            {
                this.IsAllSelect = false;
            }
            else
            {
                this.IsAllSelect = null;
            }
        }
    }
}
