/*
 * Page view model with no state: its constructor and its ParameterChanged override do nothing, so
 * parameter notifications have no effect.
 */
using SolveRex.ViewModel;

namespace BlockEditor2.ViewModel.Pages {
    /// <summary>
    /// 選択なしブロックViewModel
    /// </summary>
    public class BlockSettingNotselected : PageVMBase {
        public BlockSettingNotselected() {

        }

        public override void ParameterChanged() {

        }
    }
}
