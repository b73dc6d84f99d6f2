/*
 * Parent page view model that holds one child view model for each of the four safety pages, all
 * created in the constructor.
 */
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.SafetySettings
{
    public class SafetyBasePageVm : PageVmBase
    {
        /// <summary>
        /// Children are built eagerly, so work in their constructors runs when this page model is
        /// created, not when a page is shown.
        /// </summary>
        public SafetyBasePageVm()
        {
            this.SwitchAssignPageVm = new SwitchAssignPageVm();
            this.SafetyParameterSettingPageVm = new SafetyParameterSettingPageVm();
            this.FsoeSettingPageVm = new FsoeSettingPageVm();
            this.SafetyGraphPageVm = new SafetyGraphPageVm();
        }

        /// <summary>
        /// 入出力信号設定画面
        /// </summary>
        public SwitchAssignPageVm SwitchAssignPageVm { get; set; }

        /// <summary>
        /// FSoE関連設定画面
        /// </summary>
        public FsoeSettingPageVm FsoeSettingPageVm { get; set; }

        /// <summary>
        /// 安全関連パラメーター設定画面
        /// </summary>
        public SafetyParameterSettingPageVm SafetyParameterSettingPageVm { get; set; }

        /// <summary>
        /// 安全機能確認画面
        /// </summary>
        public SafetyGraphPageVm SafetyGraphPageVm { get; set; }
    }
}
