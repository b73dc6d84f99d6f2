using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// システムパラメータ設定ページのViewModel
    /// ※ユーザーパラメータ設定ページと同じ表で、システムパラメータを表示する
    /// </summary>
    public class SystemParameterSettingPageVm : UserParameterSettingPageVm
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public SystemParameterSettingPageVm()
            : base(ParameterType.SYSTEM, PanatermManager.Instance.FavoriteSystemParameterIds)
        {
        }
    }
}
