/*
 * Edits one amp's nickname. OK writes the name to an online amp, and stays open with an error
 * message if the write fails; on an offline amp it just sets the property. Either way, a
 * successful OK sets HasChangedNickName to true and closes the dialog; Cancel closes with it
 * false.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.DeviceTreeSetting
{
    /// <summary>
    /// 名前設定ダイアログのViewModel
    /// ※オンラインのアンプにはニックネームを書き込み、オフラインのアンプは表示名だけ変える
    /// </summary>
    public class SettingNickNameDialogVm : DialogVmBase
    {
        // 対象アンプ
        private readonly ServoAmp amp;

        private string nickName;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp">対象アンプ</param>
        public SettingNickNameDialogVm(ServoAmp amp)
        {
            this.amp = amp;
            // amp is dereferenced here, so it must not be null.
            this.nickName = amp.NickName;
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// 入力中のニックネーム
        /// </summary>
        public string NickName
        {
            get { return this.nickName; }
            set
            {
                this.nickName = value;
                this.OnPropertyChanged(() => this.NickName);
            }
        }

        /// <summary>
        /// ニックネームを変更したか
        /// </summary>
        public bool HasChangedNickName { get; private set; }

        public DelegateCommand OkCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        private void ExecuteOkCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "名前設定ダイアログ:設定開始");
            // Null input is stored as an empty name.
            var newName = this.NickName ?? string.Empty;
            if (this.amp.IsOnline)
            {
                // 書込みに失敗した場合はダイアログを閉じない
                if (!this.amp.WriteNickName(newName))
                {
                    // The dialog stays open after a failed write; if no handler is set, nothing is
                    // shown, and HasChangedNickName keeps its previous value.
                    this.ShowMessageDialog?.Invoke(Properties.Resources.MsgErrorWriteParameter, SolveRex.MessageDialog.MessageTypes.Error);
                    return;
                }
            }
            else
            {
                this.amp.NickName = newName;
            }

            // Set before closing so the caller can read it once the window is gone.
            this.HasChangedNickName = true;
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            this.HasChangedNickName = false;
            this.CloseDialogWindow(this);
        }
    }
}
