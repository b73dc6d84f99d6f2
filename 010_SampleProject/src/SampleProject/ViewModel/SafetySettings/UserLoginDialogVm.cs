/*
 * Holds the user ID and password typed into a login dialog. The values are stored here but not
 * checked. OK sets DialogResult to true and closes. Cancel closes without touching DialogResult,
 * which stays false unless OK already ran.
 */
using SampleProject.ViewModel.Dialogs;
using SolveRex.ViewModel;
using SampleProject.Properties;

namespace SampleProject.ViewModel.SafetySettings
{
    /// <summary>
    /// ユーザー承認ダイアログのViewModelクラス
    /// </summary>
    public class UserLoginDialogVm : DialogVmBase
    {
        /// <summary>
        /// Backing field, written both by the property setter and by UpdatePasswordFromView.
        /// </summary>
        private string usrPasswordStr;


        #region コンストラクタ


        /// <summary>
        /// コンストラクタです
        /// </summary>        
        public UserLoginDialogVm() 
        {
            OKCommand = new DelegateCommand(OkCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);
        }

        #endregion

        #region プロパティ

        public string Title => Resources.UserLogin;

        /// <summary>
        /// 変更コマンド
        /// </summary>
        public DelegateCommand ChangeCommand { get; set; }

        /// <summary>
        /// OKコマンド
        /// </summary>
        public DelegateCommand OKCommand { get; set; }
        /// <summary>
        /// Cancelコマンド
        /// </summary>
        public DelegateCommand CancelCommand { get; set; }

        /// <summary>
        /// ユーザーPW文字列
        /// </summary>
        public string UsrPasswordStr
        {
            // The setter raises change notification for every assignment, including an unchanged
            // value.
            get => usrPasswordStr;
            set
            {
                usrPasswordStr = value;
                OnPropertyChanged(() => UsrPasswordStr);
            }
        }

        /// <summary>
        /// ユーザーID文字列
        /// </summary>
        public string UsrIDStr { get; set; }

        /// <summary>
        /// 登録が成功したか
        /// </summary>
        public bool DialogResult { get; set; }

        #endregion

        #region メソッド
        /// <summary>
        /// Writes the field directly and raises the same notification as the setter, so the two
        /// paths have the same effect.
        /// </summary>
        public void UpdatePasswordFromView(string password)
        {
            this.usrPasswordStr = password;
            OnPropertyChanged(() => UsrPasswordStr);
        }

        /// <summary>
        ///OKコマンド処理
        /// </summary>
        /// <param name="obj"></param>
        private void OkCommandExecute(object obj)
        {
            // Set before the close delegate runs, so the result is already true when the close
            // handler runs.
            DialogResult = true;
            this.CloseDialogWindow.Invoke(this as DialogVmBase);
        }

        /// <summary>
        /// キャンセルコマンド
        /// </summary>
        private void CancelCommandExecute()
        {
            // DialogResult is not reset here, so it keeps whatever value it had.
            this.CloseDialogWindow.Invoke(this as DialogVmBase);
        }

        #endregion

    }

}
