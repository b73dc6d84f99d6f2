/*
 * Shows the amp currently selected in the manager's edit list, and reads it again each time the
 * page is displayed.
 */
using System.Linq;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.IOSetting
{
    /// <summary>
    /// 入出力設定ページのViewModel
    /// </summary>
    public class IOSettingPageVm : PageVmBase
    {
        private ServoAmp selectedAmp;

        /// <summary>
        /// 選択中のアンプ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
            // The setter is private, so only Shown changes the amp, and each change raises a
            // notice.
            private set
            {
                this.selectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
            }
        }

        /// <summary>
        /// 表示時に選択中のアンプを読み直す
        /// </summary>
        public override void Shown()
        {
            // This is null when no amp is selected. When several amps are selected, the first one
            // in list order is used.
            this.SelectedAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.IsSelected);
        }
    }
}
