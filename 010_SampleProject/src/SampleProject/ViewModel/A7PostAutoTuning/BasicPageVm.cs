/*
 * View model of the standard post-auto-tuning page. It holds the left-column width, the selected
 * amplifier and the shown logging tab as bindable properties, and the three commands are plain
 * settable properties with no logic in this class. IsOnline is derived from the selected amp
 * rather than stored, so both the SelectedAmp setter and the connection-change callback raise its
 * change notice. That lets bindings re-read IsOnline whenever the amp or its connection changes.
 */
using System.Collections.Generic;
using System.Windows;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// ポストオートチューニング(標準)ページのViewModel
    /// ※発振・振動・詳細設定読込のコマンドは上位ページ(A7PostAutoTuningPageVm)が設定する
    /// </summary>
    public class BasicPageVm : PageVmBase, IDeviceConnectionChanged
    {
        /// <summary>
        /// Auto sizes the left column to its content until a width is set.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        private ServoAmp selectedAmp;
        private PostAutoTuningLoggingTypes currentLoggingTabType;

        /// <summary>
        /// 上位ページのViewModelへの参照
        /// </summary>
        public PageVmBase ParentPageVm { get; set; }

        /// <summary>
        /// 発振抑制コマンド
        /// </summary>
        public DelegateCommand OscillationCommand { get; set; }

        /// <summary>
        /// 振動抑制コマンド
        /// </summary>
        public DelegateCommand VibrationCommand { get; set; }

        /// <summary>
        /// 詳細設定読込コマンド
        /// </summary>
        public DelegateCommand LoadAdvancedSettingCommand { get; set; }

        /// <summary>
        /// 左列の幅
        /// </summary>
        public GridLength GridColWidthLeft
        {
            get { return this.gridColWidthLeft; }
            set
            {
                this.gridColWidthLeft = value;
                // The notice is raised on every set, even when the value has not changed.
                this.OnPropertyChanged(() => this.GridColWidthLeft);
            }
        }

        /// <summary>
        /// 選択中のアンプ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
            set
            {
                this.selectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
                // IsOnline reads the selected amp, so switching amps must also refresh it. Setting
                // null makes it false.
                this.OnPropertyChanged(() => this.IsOnline);
            }
        }

        /// <summary>
        /// 選択中のアンプがオンラインか
        /// </summary>
        public bool IsOnline => this.selectedAmp != null && this.selectedAmp.IsOnline;

        /// <summary>
        /// 表示中のロギングタブ
        /// </summary>
        public PostAutoTuningLoggingTypes CurrentLoggingTabType
        {
            get { return this.currentLoggingTabType; }
            set
            {
                this.currentLoggingTabType = value;
                // Notified on every set; the tab value is not checked against the enum's members.
                this.OnPropertyChanged(() => this.CurrentLoggingTabType);
            }
        }

        /// <summary>
        /// 接続状態が変わった時の処理
        /// </summary>
        /// <param name="devs">接続状態が変わったアンプ</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // The changed amps in devs are not inspected. IsOnline is simply re-read for whichever
            // amp is selected, even if that amp is not in the list.
            this.OnPropertyChanged(() => this.IsOnline);
        }
    }
}
