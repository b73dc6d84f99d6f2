/*
 * Shows a snapshot of the manager's shared SafetyUserInfos list. The register command opens the
 * user registration dialog unless its parameter is boolean true. Once the dialog call returns, the
 * snapshot is rebuilt so a newly added user appears.
 */
using System;
using System.Collections.ObjectModel;
using SampleProject.Model.Managers;
using SampleProject.Model.SafetySettings;
using SampleProject.ViewModel.Dialogs;
using SolveRex.ViewModel;
using SampleProject.Properties;


namespace SampleProject.ViewModel.SafetySettings
{
    /// <summary>
    /// ユーザー設定ダイアログのViewModelクラス
    /// </summary>
    public class UserSettingDialogVm : DialogVmBase
    {
        public ObservableCollection<UserInfo> UserInfo { get; set; } = new ObservableCollection<UserInfo>();

        #region コンストラクタ

        /// <summary>
        /// コンストラクタです
        /// </summary>        
        public UserSettingDialogVm()
        {
            UpdateUserInfo();
            RegisterCommand = new DelegateCommand(ExecuteRegisterCommand);

        }

        #endregion

        #region プロパティ

        public string Title => Resources.UserSetting;

        public DelegateCommand RegisterCommand { get; set;}

        #endregion

        #region メソッド


        private void ExecuteRegisterCommand(Object obj)
        {
            // Only a boxed true skips the dialog; null, false and non-bool parameters all open it.
            if (!(obj is bool isLogin && isLogin)) //ログインモードでなければ、ユーザー登録ダイアログを開く
            {
                // ユーザー登録ダイアログを開く
                UserRegisterDialogVm dialog = new UserRegisterDialogVm();
                // The list is rebuilt right after ShowDialogWindow returns.
                this.ShowDialogWindow.Invoke(dialog);
                // ユーザー情報を更新する
                UpdateUserInfo();
            }
        }

        /// <summary>
        /// ユーザー情報を更新する
        /// </summary>
        private void UpdateUserInfo()
        {
            // A new collection replaces the old one instead of editing it in place, which is why
            // UserInfo needs its own property-change notification.
            ObservableCollection<UserInfo> buf = new ObservableCollection<UserInfo>();
            foreach (var uINFO in PanatermManager.Instance.SafetyUserInfos)
            {
                buf.Add(uINFO);
            }

            UserInfo = buf;
            OnPropertyChanged(() => UserInfo);
        }

        #endregion
    }

}
