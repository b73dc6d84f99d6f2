/*
 * Alarm warning-level page for the selected amp; re-announcing SelectedAmp after an input changes
 * makes bindings re-read its values and error state.
 */
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.Alarm
{
    /// <summary>
    /// アラーム(警告レベル)設定ページのViewModel
    /// </summary>
    public class AlarmParameterSettingPageVm : SelectedAmpPageVmBase
    {
        /// <summary>
        /// 入力値の変更後にエラー表示を更新する
        /// </summary>
        public void UpdateErrorProperty()
        {
            this.OnPropertyChanged(() => this.SelectedAmp);
        }
    }
}
