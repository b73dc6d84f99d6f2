using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.RTEXMonitor
{
    /// <summary>
    /// RTEXコマンドモニタ画面のVM (RTEXMonitorPage に表示する; 画面はまだ項目を持たない)
    /// </summary>
    public class RTEXMonitorPageVm : PageVmBase
    {
    }
}
