/*
 * Shows the current and past alarms of one amp chosen from the edited devices, and lets the user
 * clear them. Every selection change, clear command and dialog show goes through Update. Update
 * re-reads from the amp only when it is online, then announces SelectedDevice and Alarms so the
 * view re-binds. Page navigation is not done here: the three Navigate methods only raise events
 * for a subscriber to act on.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SolveRex.ViewModel;
using SampleProject.Model.Alarm;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.Alarm
{
    /// <summary>
    /// アラーム・警告ダイアログのViewModel
    /// ※関連ページへの移動はイベントでメインウィンドウに依頼する
    /// </summary>
    public class AlarmAndWarningDialogVm : DialogVmBase
    {
        /// <summary>
        /// 関連パラメータのページへ移動する時のイベント(SolutionParameterEventArgs)
        /// </summary>
        public event EventHandler NavigateToParameterPageEvent;

        /// <summary>
        /// ドライブレコーダのページへ移動する時のイベント
        /// </summary>
        public event EventHandler NavigateToDriveRecorderPageEvent;

        /// <summary>
        /// 劣化診断のページへ移動する時のイベント
        /// </summary>
        public event EventHandler NavigateToDeteriorationDiagnosisPageEvent;

        /// <summary>
        /// As a field initializer this runs before the constructor. It picks the first edited amp,
        /// or null when the list is empty, in which case the commands only refresh.
        /// </summary>
        private ServoAmp selectedDevice = PanatermManager.Instance.EditDevices.FirstOrDefault();

        public AlarmAndWarningDialogVm()
        {
            // Update runs after the clear so the list shows what the amp reports afterwards rather
            // than the state before the clear.
            this.ClearAlarmCommand = new DelegateCommand(() => { this.SelectedDevice?.ClearAlarm(); this.Update(); });
            this.ClearAlarmHistoryCommand = new DelegateCommand(() => { this.SelectedDevice?.ClearAlarmHistory(); this.Update(); });
        }

        /// <summary>編集中のアンプ</summary>
        public List<ServoAmp> Devices => PanatermManager.Instance.EditDevices;

        /// <summary>表示するアンプ</summary>
        public ServoAmp SelectedDevice
        {
            get { return this.selectedDevice; }
            // The setter raises no notification itself; Update announces the change after
            // re-reading from the newly chosen amp.
            set { this.selectedDevice = value; this.Update(); }
        }

        /// <summary>発生中(先頭)と履歴のアラーム</summary>
        public AlarmAndWarningsInfo.AlarmInfo[] Alarms => this.SelectedDevice?.AlarmAndWarnings?.AlarmList;

        /// <summary>発生中のアラームを解除する</summary>
        public DelegateCommand ClearAlarmCommand { get; }

        /// <summary>アラーム履歴を消去する</summary>
        public DelegateCommand ClearAlarmHistoryCommand { get; }

        public override void Shown()
        {
            this.Update();
        }

        /// <summary>アンプからアラームと履歴を読み直す</summary>
        private void Update()
        {
            // History is read only when the alarm read succeeds on an online amp; otherwise Alarms
            // shows whatever the amp object already holds.
            if (this.SelectedDevice?.IsOnline == true && this.SelectedDevice.GetAlarms())
            {
                this.SelectedDevice.GetAlarmHistories();
            }

            this.OnPropertyChanged(() => this.SelectedDevice);
            this.OnPropertyChanged(() => this.Alarms);
        }

        /// <summary>
        /// 関連パラメータのページへ移動する
        /// </summary>
        /// <param name="e">関連パラメータの情報</param>
        public void NavigateToParameterPage(EventArgs e)
        {
            // The arguments pass through unchanged with this dialog as sender; with no subscriber
            // nothing happens.
            this.NavigateToParameterPageEvent?.Invoke(this, e);
        }

        /// <summary>
        /// ドライブレコーダのページへ移動する
        /// </summary>
        public void NavigateToDriveRecorderPage()
        {
            this.NavigateToDriveRecorderPageEvent?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// 劣化診断のページへ移動する
        /// </summary>
        public void NavigateToDeteriorationDiagnosisPage()
        {
            this.NavigateToDeteriorationDiagnosisPageEvent?.Invoke(this, EventArgs.Empty);
        }
    }
}
