using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.AnalogInput
{
    /// <summary>
    /// アナログ入力ページのViewModel
    /// </summary>
    public class AnalogInputPageVm : SelectedAmpPageVmBase
    {
    }
}
