/*
 * Collects a new safety user's ID, password and role index. On OK it builds a UserInfo and adds it
 * to the manager's shared SafetyUserInfos list, but only if no existing entry has the same UserId.
 * It then writes the user file through UserInfoIO and closes. A duplicate ID is skipped without
 * any message, and the dialog closes either way. The role choices come from a fresh UserInfo's
 * role name list.
 */
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Dialogs;
using SolveRex.ViewModel;
using SampleProject.Properties;
using SampleProject.Model.SafetySettings;
using SampleProject.Types.Enums;

namespace SampleProject.ViewModel.SafetySettings
{

    /// <summary>
    /// ユーザー登録ダイアログのViewModelクラス
    /// </summary>
    public class UserRegisterDialogVm : DialogVmBase
    {
        /// <summary>ユーザー情報</summary>
        UserInfo userInfo = new UserInfo();

        /// <summary>ユーザIDの文字列</summary>
        private string usrIDStr;

        /// <summary>ユーザPWの文字列</summary>
        private string usrPasswordStr;

        /// <summary>
        /// Backing field for KeyFilePath; the OK handler never reads it.
        /// </summary>
        private string keyFilePath;


        #region コンストラクタ

        /// <summary>
        /// コンストラクタです
        /// </summary>        
        public UserRegisterDialogVm()
        {
            // Assigned through the property rather than the field, so change notification fires
            // for the fixed default path.
            KeyFilePath = $"C:\\Program Files\\Lorvolin Industry\\MINAS\\PANATERM V7\\DataBase\\公開鍵.txt";
            OKCommand = new DelegateCommand(OkCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);
        }

        #endregion

        #region プロパティ
        public string Title => Resources.UserRegister;

        /// <summary>
        /// 安全機能登録の権限リスト
        /// </summary>
        public List<string> AuthorityList => userInfo.GetSafetyRoleNameList();

        /// <summary>
        /// 選択した安全機能登録権限
        /// </summary>
        public int SelectedAuthority { get; set; }

        /// <summary>
        /// ユーザーID文字列
        /// </summary>
        public string UsrIDStr
        {
            get => usrIDStr;
            set
            {
                // Only values shorter than six characters are stored. "abcde" is accepted, while
                // "abcdef" is ignored and the previous ID kept. A null value throws on Length.
                if (value.Length < 6)
                {
                    this.usrIDStr = value;
                    OnPropertyChanged(() => UsrIDStr);
                }
            }
        }

        /// <summary>
        /// ユーザーPW文字列
        /// </summary>
        public string UsrPasswordStr
        {
            // Unlike UsrIDStr, any value is accepted, with no length check.
            get => usrPasswordStr;
            set
            {
                this.usrPasswordStr = value;
                OnPropertyChanged(() => UsrPasswordStr);
            }
        }

        /// <summary>
        /// 公開鍵ファイルパス
        /// </summary>
        public string KeyFilePath
        {
            get => keyFilePath;
            set
            {
                this.keyFilePath = value;
                OnPropertyChanged(() => KeyFilePath);
            }
        }

        /// <summary>
        /// OKコマンド
        /// </summary>
        public DelegateCommand OKCommand { get; set; }
        /// <summary>
        /// Cancelコマンド
        /// </summary>
        public DelegateCommand CancelCommand { get; set; }

        #endregion

        #region メソッド
        /// <summary>
        /// Same effect as the UsrPasswordStr setter: the field is written and notification raised.
        /// </summary>
        public void UpdatePasswordFromView(string password)
        {
            this.usrPasswordStr = password;
            OnPropertyChanged(() => UsrPasswordStr);
        }

        /// <summary>
        /// OKコマンド処理
        /// </summary>
        /// <param name="obj"></param>
        private void OkCommandExecute(object obj)
        {
            UserInfo regUsrInfo = new UserInfo();
            regUsrInfo.UserId = UsrIDStr;
            // The selected index is cast straight to SafetyRole, so list position n maps to enum
            // value n.
            regUsrInfo.UserRole = (SafetyRole)SelectedAuthority;
            regUsrInfo.UserPassword = UsrPasswordStr; //入力されたパスワード

            var userInfos = PanatermManager.Instance.SafetyUserInfos;
            // The match uses exact, case-sensitive string equality on UserId.
            if (PanatermManager.Instance.SafetyUserInfos.Where(x => x.UserId == regUsrInfo.UserId).FirstOrDefault() == null)
            {
                PanatermManager.Instance.SafetyUserInfos.Add(regUsrInfo);
                // The file is written only when a new user was actually added.
                UserInfoIO.WriteUserInfoFileData();
            }

            // Reuses the cancel path to close, whether or not the user was added.
            CancelCommandExecute();
        }

        /// <summary>
        /// キャンセルコマンド
        /// </summary>
        private void CancelCommandExecute()
        {
            this.CloseDialogWindow.Invoke(this as DialogVmBase);
        }
        #endregion

    }

}
