/*
 * Reads parameters from every device in the manager's EditDevices that is not in offline mode. The
 * confirm command shows a splash and calls ReadParameters(true) on each device in turn on a worker
 * task. It records the display name of each device that returns false. After the task it sets
 * DialogResult to true only if no device failed, shows one error listing the failed names, and
 * closes the dialog. Cancel sets the result to false and closes.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// パラメータ読み込みダイアログのViewModel
    /// ※オンラインのアンプ全てからパラメータを読み込む
    /// </summary>
    public class ParameterReadDialogVm : DialogVmBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ParameterReadDialogVm()
        {
            this.ConfirmCommand = new DelegateCommand(this.ExecuteConfirmCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// タイトル
        /// </summary>
        public override string Title => Resources.TitleParameterReadDialog;

        /// <summary>
        /// 読み込みが成功したか
        /// </summary>
        public bool DialogResult { get; private set; }

        public DelegateCommand ConfirmCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        private async void ExecuteConfirmCommand()
        {
            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ:読み込み開始");
            var ngAmpNames = new List<string>();
            this.ShowSplash?.Invoke(Resources.MsgParameterLoading, null);
            // The list is filled only inside the task and read only after the await, so two
            // threads never use it at the same time.
            await Task.Run(() =>
            {
                foreach (ServoAmp amp in PanatermManager.Instance.EditDevices.Where(x => !x.IsOfflineMode))
                {
                    if (!amp.ReadParameters(true))
                    {
                        ngAmpNames.Add(amp.DisplayName);
                    }
                }
            });
            this.CloseSplash?.Invoke();

            // 1台でも失敗したら失敗したアンプを表示して結果を失敗とする
            this.DialogResult = ngAmpNames.Count == 0;
            if (!this.DialogResult)
            {
                // The failed names are joined one per line into the message format.
                this.ShowMessageDialog?.Invoke(string.Format(Resources.MsgErrorReadParameters, string.Join(Environment.NewLine, ngAmpNames)), MessageTypes.Error);
            }

            P7Log.Print(P7LogTypes.Normal, this.Title + "ダイアログ:読み込み終了");
            // The dialog closes only after DialogResult is set, so the window that opened it can
            // read the outcome.
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            this.DialogResult = false;
            this.CloseDialogWindow(this);
        }
    }
}
