using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.BlockEditor
{
    /// <summary>
    /// ブロックエディタページのViewModel
    /// </summary>
    public class BlockEditorPageVm : SelectedAmpPageVmBase
    {
    }
}
