/*
 * View model for the connection-error cause page; it only stores the troubleshooting dialog view
 * model passed to its constructor and adds no behaviour.
 */
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.TroubleShooting
{
    /// <summary>
    /// 接続エラー原因ページのViewModel
    /// </summary>
    public class ConnectionErrorPageVm : PageVmBase
    {
        private readonly TroubleShootingDialogVm parentVm;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parentVm">トラブルシューティングダイアログのViewModel</param>
        public ConnectionErrorPageVm(TroubleShootingDialogVm parentVm)
        {
            this.parentVm = parentVm;
        }
    }
}
