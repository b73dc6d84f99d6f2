/*
 * Page for the selected amp whose only action starts the block editor through a control object
 * owned by this page.
 */
using SolveRex.ViewModel;
using SampleProject.Model.BlockEditor;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.BlockEditor
{
    /// <summary>
    /// ブロックエディタページのViewModel
    /// </summary>
    public class BlockEditorPageVm : SelectedAmpPageVmBase
    {
        /// <summary>
        /// One instance per page, so repeated commands call Start on the same object.
        /// </summary>
        private readonly BlockEditorControl blockEditorControl = new BlockEditorControl();

        public BlockEditorPageVm()
        {
            this.StartBlockEditorCommand = new DelegateCommand(() => this.blockEditorControl.Start());
        }

        /// <summary>
        /// 選択中のアンプでブロックエディタを開く
        /// </summary>
        public DelegateCommand StartBlockEditorCommand { get; }
    }
}
