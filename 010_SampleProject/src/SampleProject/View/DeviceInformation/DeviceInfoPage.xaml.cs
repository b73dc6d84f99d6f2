/*
 * Code-behind for the device information page, which only loads its XAML markup through
 * InitializeComponent.
 */
using System.Windows.Controls;

namespace SampleProject.View.DeviceInformation
{
    /// <summary>
    /// 機器情報ページ（DeviceInfoPageVm を表示する）
    /// </summary>
    public partial class DeviceInfoPage : Page
    {
        public DeviceInfoPage()
        {
            this.InitializeComponent();
        }
    }
}
