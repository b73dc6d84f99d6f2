/*
 * Hosts the pin assignment step by combining two child page view models: a MonitorPageVm that
 * supplies physical output status and an IOSettingPageVm for the assignment settings. Shown
 * creates both afresh each time and shows them, and Closing closes them, so the children follow
 * the lifecycle of this page. A force output command opens a dialog for the selected amp, and only
 * one such dialog view model exists at a time.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.Pages;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace SampleProject.ViewModel.Setup
{
    internal class PinAssignmentPageVm : PageVmBase
    {
        private MonitorPageVm monitorPageVm;

        public List<MonitorPageVm.SignalLabelTypeItem> SignalLabelTypeList { get; } = new List<MonitorPageVm.SignalLabelTypeItem>();

        public PinAssignmentPageVm()
        {
        }

        private PageVmBase ioSettingPageVm;
        public PageVmBase IoSettingPageVm
        {
            get { return ioSettingPageVm; }
            private set
            {
                ioSettingPageVm = value;
                OnPropertyChanged("IoSettingPageVm");
            }
        }

        /// <summary>
        /// 展示选中引脚分配的驱动器
        /// </summary>
        public ServoAmp SelectedAmp { get; private set; }


        /// <summary>
        /// モニターアイテム取得[物理输出状态]
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPhysicStatus
        {
            get
            {
                // With no selected amp an empty collection is returned; otherwise the monitor
                // child, created in Shown, supplies the items.
                if (SelectedAmp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }
                else
                {
                    return monitorPageVm.MonitorItemPhysicStatus;
                }
            }
        }
        // 强制输出输入信号
        public DelegateCommand ForceOutputSignalChangeCommand { get; set; }

        /// <summary>
        /// タブ表示時
        /// </summary>
        public override void Shown()
        {
            // The command is created here, so it is null until the page has been shown.
            ForceOutputSignalChangeCommand = new DelegateCommand(ExecuteForceOutputSignalCommand);
            SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            // 创建监控页面ViewModel
            monitorPageVm = new MonitorPageVm();
            monitorPageVm.Shown();

            // 创建引脚分配设置页面ViewModel
            IoSettingPageVm = new IOSetting.IOSettingPageVm();
            IoSettingPageVm.Shown();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // The null-conditional calls let Closing run even if Shown never created the children.
            monitorPageVm?.Closing(CloseReason.Succession);
            IoSettingPageVm?.Closing(CloseReason.Succession);
            return false;
        }
        #region Force Output
        readonly object forceOuputWindowLock = new object();
        ForceOutputDialogVm forceOutputDialogVm = null;

        // 強制出力コマンド実行処理
        private void ExecuteForceOutputSignalCommand()
        {
            lock (forceOuputWindowLock)
            {
                // A dialog is already open; the field is cleared only by ForceOutputDialogClosed
                // when the dialog raises ClosedEvent.
                if (forceOutputDialogVm != null) return;
                forceOutputDialogVm = new ForceOutputDialogVm(SelectedAmp);
                forceOutputDialogVm.ClosedEvent += ForceOutputDialogClosed;
                ShowDialogWindow(forceOutputDialogVm);
            }
        }
        private void ForceOutputDialogClosed()
        {
            // Clearing the field lets the next command execution open a new dialog.
            forceOutputDialogVm = null;
        }
        #endregion
    }
}
