/*
 * Device information page for one amp, possibly null; the nickname is copied from the amp at
 * construction into an editable property.
 */
using SampleProject.Model.Device;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.DeviceInformation
{
    /// <summary>
    /// 機器情報ページのViewModel
    /// </summary>
    public class DeviceInfoPageVm : PageVmBase
    {
        private string nickName;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="device">表示するアンプ(選択がなければnull)</param>
        public DeviceInfoPageVm(ServoAmp device)
        {
            this.Device = device;
            this.nickName = device?.NickName;
        }

        /// <summary>
        /// 表示するアンプ
        /// </summary>
        public ServoAmp Device { get; }

        /// <summary>
        /// 表示するニックネーム
        /// </summary>
        public string NickName
        {
            get { return this.nickName; }
            set
            {
                // Only the page's copy changes here; this setter writes nothing back to Device.
                this.nickName = value;
                this.OnPropertyChanged(() => this.NickName);
            }
        }
    }
}
