using System.Linq;
using System.Windows;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.Alarm
{
    /// <summary>
    /// アラーム(警告レベル)設定ページのViewModel
    /// </summary>
    public class AlarmParameterSettingPageVm : PageVmBase
    {
        private GridLength gridColWidthLeft = GridLength.Auto;
        private ServoAmp selectedAmp;

        /// <summary>
        /// 左列の幅
        /// </summary>
        public GridLength GridColWidthLeft
        {
            get { return this.gridColWidthLeft; }
            set
            {
                this.gridColWidthLeft = value;
                this.OnPropertyChanged(() => this.GridColWidthLeft);
            }
        }

        /// <summary>
        /// 選択中のアンプ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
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
            this.SelectedAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.IsSelected);
        }

        /// <summary>
        /// 入力値の変更後にエラー表示を更新する
        /// </summary>
        public void UpdateErrorProperty()
        {
            this.OnPropertyChanged(() => this.SelectedAmp);
        }
    }
}
