using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.SafetySettings
{
    /// <summary>
    /// 安全機能設定情報画面のViewModelクラス
    /// </summary>
    public class SwitchAssignPageVm : PageVmBase
    {
        #region コンストラクタ

        /// <summary>
        /// コンストラクタです
        /// </summary>
        public SwitchAssignPageVm()
        {           
        }

        #endregion
    }

}
