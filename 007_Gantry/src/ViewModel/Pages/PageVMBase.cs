/*
 * Abstract base for the difference dialog's page VMs; each subclass implements ParameterChanged.
 */
using SolveRex.ViewModel;

namespace Gantry.ViewModel.Pages
{
    public abstract class PageVMBase : ViewModelBase
    {
        /// <summary>
        /// 内部でのパラメータ変更時の処理（VM → 表示先の通知）
        /// </summary>
        public abstract void ParameterChanged();
    }
}
