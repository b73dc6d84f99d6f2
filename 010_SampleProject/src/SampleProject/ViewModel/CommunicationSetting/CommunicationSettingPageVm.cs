using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.CommunicationSetting
{
    /// <summary>
    /// 通信設定ページのViewModel
    /// </summary>
    public class CommunicationSettingPageVm : SelectedAmpPageVmBase
    {
    }
}
