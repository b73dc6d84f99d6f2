/*
 * Lists the opened files held by MotorAutoSetupManager.Instance. Confirming copies the selected
 * file into the amplifier's shown values through CopyToAmp and can send them on a worker thread
 * between the splash events. It then notifies the page view model and raises CloseWindowEvent,
 * while cancelling only raises CloseWindowEvent. The view subscribes to these events and does the
 * actual window work.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Windows;

namespace MotorAutoSetup.ViewModel.Dialogs
{
    /// <summary>
    /// Copies the parameters and setup settings of one opened setup data file to the connected
    /// amplifier's shown values, and sends them when asked to.
    /// </summary>
    public class CopyMASDataDialogVm : ViewModelBase
    {
        private MASFileData selectedFile;

        public CopyMASDataDialogVm()
        {
            this.MASFileList = MotorAutoSetupManager.Instance.MASFileList;
            this.ConfirmCommand = new DelegateCommand(this.ConfirmCommandExecute);
            this.CancelCommand = new DelegateCommand(() => this.CloseWindowEvent?.Invoke(this, null));
        }

        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;

        public List<MASFileData> MASFileList { get; private set; }
        public DelegateCommand ConfirmCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>コピー後にアンプへ送信するか</summary>
        public bool IsSendParameter { get; set; }

        public MASFileData SelectedFile
        {
            get { return this.selectedFile; }
            set { this.selectedFile = value; this.OnPropertyChanged(() => this.SelectedFile); }
        }

        /// <summary>
        /// 選択ファイルの値をアンプの表示値へ写す (同じ群・番号のパラメータのみ)
        /// </summary>
        public static void CopyToAmp(MASFileData source, ServoAmp amp)
        {
            // Parameters are matched by Assort and No; any that the amplifier lacks are skipped,
            // and only DisplayValue is copied.
            foreach (var parameter in source.Parameters.GetAllParameter())
            {
                var target = amp.Parameters.GetParameter(parameter.Assort, parameter.No);
                if (target != null)
                {
                    target.DisplayValue = parameter.DisplayValue;
                }
            }
            // Copied by position: entry 0 goes to Step2, 1 to CoCuRsp and 2 to Step3. The loop
            // stops at the shorter list, so a file with two entries leaves Step3 unchanged.
            var targets = new[] { amp.LinearAutoSetupParameterStep2, amp.LinearAutoSetupParameterCoCuRsp, amp.LinearAutoSetupParameterStep3 };
            for (int i = 0; i < targets.Length && i < source.LinearAutoSetupParameter.Count; i++)
            {
                targets[i].CopyFrom(source.LinearAutoSetupParameter[i]);
            }
        }

        private async void ConfirmCommandExecute()
        {
            // With no selection, nothing happens and the dialog stays open.
            if (this.SelectedFile == null)
            {
                return;
            }
            var amp = MotorAutoSetupManager.Instance.ServoAmp;
            CopyToAmp(this.SelectedFile, amp);
            if (this.IsSendParameter)
            {
                this.ShowSplashDialogEvent?.Invoke(this, new ShowMessageArgs { Message = Resources.MsgFileCopying });
                bool sent = false;
                // Sending runs on the thread pool so the splash can show; await resumes on the UI
                // thread before the splash is closed.
                await Task.Run(() => sent = amp.SendParameters());
                this.CloseSplashDialogEvent?.Invoke(this, null);
                // On failure the copied values stay in the amplifier's shown values, but the page
                // is not notified and the dialog stays open.
                if (!sent)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgFailedCopy, Application.Current.MainWindow);
                    return;
                }
            }
            MotorAutoSetupManager.Instance.GetPageVm()?.NotifyMasDataChanged();
            this.CloseWindowEvent?.Invoke(this, null);
        }
    }
}
