/*
 * Backs the trial-run pattern page for the amp that is currently selected among the edited
 * devices. It holds a layout width for the common area and a servo state flag. Raising the flag
 * only records the state; lowering it from true first sends a servo-OFF command to the target amp,
 * then stores and announces the new value.
 */
using System.Linq;
using System.Windows;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.AITuning
{
    /// <summary>
    /// 試運転パターン設定ページのViewModel
    /// </summary>
    public class TrialRunPatternSettingPageVm : PageVmBase
    {
        private GridLength gridColWidthLeftCommon = GridLength.Auto;
        private bool isServoOn;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public TrialRunPatternSettingPageVm()
        {
            // Resolved once at construction; if no edited amp is selected, this stays null for the
            // page's lifetime and IsServoOn never sends anything.
            this.TargetAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.IsSelected);
        }

        /// <summary>
        /// 対象アンプ
        /// </summary>
        public ServoAmp TargetAmp { get; }

        /// <summary>
        /// 共通欄の左列の幅
        /// </summary>
        public GridLength GridColWidthLeftCommon
        {
            get { return this.gridColWidthLeftCommon; }
            set
            {
                this.gridColWidthLeftCommon = value;
                this.OnPropertyChanged(() => this.GridColWidthLeftCommon);
            }
        }

        /// <summary>
        /// サーボONしているか(falseにするとサーボOFFする)
        /// </summary>
        public bool IsServoOn
        {
            get { return this.isServoOn; }
            set
            {
                // The command goes out only on a true-to-false change, and it goes to the first
                // entry of the target amp's Childs.
                if (this.isServoOn && !value)
                {
                    this.TargetAmp?.Childs.FirstOrDefault()?.SendServoOFFCommand();
                }

                this.isServoOn = value;
                this.OnPropertyChanged(() => this.IsServoOn);
            }
        }
    }
}
