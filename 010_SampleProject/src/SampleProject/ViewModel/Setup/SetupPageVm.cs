/*
 * Hosts the setup tabs and holds one sub-page view model at a time in CurrentPageVm. PageType
 * starts as Top. Shown picks the selected amp, then builds and shows a new sub-page for the
 * current type. A tab click closes the current sub-page, stores the new type, then builds and
 * shows its sub-page. CreateSubPageVm maps each SetupPageTypes value to a view model and may
 * return null for Communication, so every call on CurrentPageVm is null-conditional. The
 * ISettingPage members do no work, and CheckSetting always passes.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System;
using System.Linq;

namespace SampleProject.ViewModel.Setup
{
    internal class SetupPageVm : PageVmBase, ISettingPage
    {
        public SetupPageVm()
        {
            _ = UpdatePageDataContextChangedHandler;
            pageType = SetupPageTypes.Top;
            TabClickCommand = new DelegateCommand(ExecuteTabClickCommand, false); // 操作検証するので実行可
        }

        public event EventHandler UpdatePageDataContextChangedHandler;

        /// <summary>
        /// TagボタンコマンドServo選択
        /// </summary>
        public DelegateCommand TabClickCommand { get; private set; }

        // ISettingPage
        public bool IsEnableSearch => false;

        // ISettingPage
        public string SearchWord { get; set; }

        public bool IsHexInputMode { get; set; }

        /// <summary>
        /// 選択中のドライバ
        /// </summary>
        public ServoAmp SelectedAmp { get; private set; }

        /// <summary>現在のページタイプ</summary>
        private SetupPageTypes pageType;

        /// <summary>
        /// 现在页面类型  setup界面第一页/第二页 
        /// </summary>
        public SetupPageTypes PageType
        {
            get { return pageType; }
            set
            {
                pageType = value;
                this.OnPropertyChanged("PageType");
            }
        }

        private PageVmBase currentPageVm;

        /// <summary>
        /// セットアップSub表示ページViewModel
        /// </summary>
        public PageVmBase CurrentPageVm
        {
            get { return currentPageVm; }
            private set
            {
                currentPageVm = value;
                this.OnPropertyChanged("CurrentPageVm");
            }
        }

        /// <summary>
        /// 設定チェック
        /// </summary>
        public bool CheckSetting()
        {
            return true;
        }

        public void ContentRendered()
        {
        }

        public void UpdateSearchWord(string searchWord) { }

        /// <summary>
        /// タブ表示時
        /// </summary>
        public override void Shown()
        {
            SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            CurrentPageVm = CreateSubPageVm(pageType);
            // A new sub-page instance is built on every Shown, so the view model from an earlier
            // visit to this tab is replaced.
            CurrentPageVm?.Shown();
        }

        /// <summary>
        /// タブ非表示時
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            CurrentPageVm?.Closing(CloseReason.Succession);
            return false;
        }

        /// <summary>
        /// タグボタンコマンド処理
        /// </summary>
        /// <param name="parameter"></param>
        private void ExecuteTabClickCommand(object parameter)
        {
            // A parameter that is not a SetupPageTypes value is ignored, and the current sub-page
            // stays open.
            if (parameter is SetupPageTypes)
            {
                var tab = (SetupPageTypes)parameter;
                // The old sub-page is closed before the switch, so its Closing runs before the new
                // one's Shown.
                CurrentPageVm?.Closing(CloseReason.Succession);
                PageType = tab;
                CurrentPageVm = CreateSubPageVm(tab);
                CurrentPageVm?.Shown();
            }
        }

        /// <summary>
        /// サブページViewModelを生成する
        /// </summary>
        /// <param name="pageType"></param>
        /// <returns></returns>
        private PageVmBase CreateSubPageVm(SetupPageTypes pageType)
        {
            switch (pageType)
            {
                case SetupPageTypes.Top:
                    return new TopPageVm();
                case SetupPageTypes.MotorSetup:
                    return new MotorSetupPageVm();
                case SetupPageTypes.ControlMode:
                    return new ControlModePageVm();
                case SetupPageTypes.CommandInput:
                    return new CommandInputPageVm();
                case SetupPageTypes.Communication:
                    // The check uses the first device in EditDevices that is not in offline mode,
                    // not SelectedAmp; only an RTEX-type amp gets a communication page, and
                    // otherwise CurrentPageVm becomes null.
                    var amp = WelvarexManager.Instance.EditDevices.FirstOrDefault(a => !a.IsOfflineMode);
                    if (amp != null && SeriesInfo.Instance.IsRTEXTypeServoAmp(amp.ProductNo))
                        return new CommunicationSetting.CommunicationSettingPageVm();
                    else return null; // 供control panel可见性绑定使用
                // The ElectricGear tab uses the view model from the ElectronicGear namespace.
                case SetupPageTypes.ElectricGear:
                    return new ElectronicGear.ElectronicGearPageVm();
                case SetupPageTypes.StopSequence:
                    return new StopSequencePageVm();
                case SetupPageTypes.PinAssignment:
                    return new PinAssignmentPageVm();
                case SetupPageTypes.WarningLevel:
                    return new Alarm.AlarmParameterSettingPageVm();
                // Any value not listed above falls back to the Top page.
                default: // TOP画面の場合
                    return new TopPageVm();
            }
        }
    }
}
