/*
 * Holds the current safety login. ApplyLogin takes a user record, looks up its role name and
 * permission list through a private UserInfo, stores them, and then raises LoginEventHandler.
 * LoginState, LoginUserStr and IsPermissionEnabled read only this stored state, so they reflect
 * the last successful ApplyLogin.
 */
using System;
using System.Collections.Generic;
using SampleProject.Types.Enums;
using SampleProject.Properties;

namespace SampleProject.Model.SafetySettings
{
    public class LoginUserInfo
    {
        /// <summary>
        /// ログイン情報変更イベント委譲
        /// </summary>
        public delegate void LoginEvent();
        /// <summary>
        /// This is a property rather than an event, so assigning it replaces any earlier handler.
        /// It is invoked only after a successful ApplyLogin.
        /// </summary>
        public LoginEvent LoginEventHandler { get; set; }

        /// <summary>
        /// ログインIDゲッター
        /// </summary>
        public string LoginUserID { get; private set; } = string.Empty;

        /// <summary>
        /// ログイン安全ユーザ区分ゲッター
        /// </summary>
        public SafetyRole LoginUserRole { get; private set; } = SafetyRole.Worker;

        /// <summary>
        /// 現在の安全ユーザの名称
        /// </summary>
        public string LoginUserRoleName { get; private set; } = string.Empty;

        /// <summary>
        /// (getter)ログイン状態を取得
        /// </summary>
        public bool LoginState
        {
            get
            {
                // The user counts as logged in only when both the ID and the role name are
                // non-blank, so the initial empty values read as logged out.
                return !string.IsNullOrWhiteSpace(LoginUserID) && !string.IsNullOrWhiteSpace(LoginUserRoleName);
            }
        }

        /// <summary>
        /// (getter)ログイン中の安全ユーザーのIDと名称
        /// </summary>
        public string LoginUserStr
        {
            get
            {
                return string.Format(Resources.LoginUserStr ,LoginUserID, LoginUserRoleName);
            }
        }

        /// <summary>
        /// ログイン中の安全ユーザーの機能リストの取得、表示可能状態
        /// </summary>
        public List<Tuple<SafetyAttribute, bool>> LoginUserPermissionList { get; private set; } = null;


        /// <summary>
        /// ログイン中の安全ユーザーの機能の表示可能状態取得
        /// </summary>
        /// <param name="attribute"></param>
        /// <returns></returns>
        public bool IsPermissionEnabled(SafetyAttribute attribute)
        {
            // Before any successful login the list is null, so every attribute reports disabled.
            if(LoginUserPermissionList == null)
            {
                return false;
            }
            // Find returns the first tuple whose attribute matches, and that tuple's flag is the
            // result.
            return LoginUserPermissionList.Find(x => x.Item1 == attribute).Item2;
        }

        /// <summary>
        /// DBより入手した情報をログイン情報一時変数に登録して、
        /// 実際のログイン情報に入れる処理
        /// </summary>
        /// <param name="loginUser"></param>
        public bool ApplyLogin(UserInfo loginUser)
        {
            string userRoleName = userInfo.GetSafetyRoleName(loginUser.UserRole);
            // An empty role name means the role was not resolved. The login is refused and every
            // current login value stays unchanged.
            if (userRoleName == string.Empty)
            {
                return false;
            }
            LoginUserID = loginUser.UserId;
            LoginUserRole = loginUser.UserRole;
            LoginUserRoleName = userRoleName;
            LoginUserPermissionList = userInfo.GetUserPermissionList(loginUser.UserRole);
            // The event is raised last so that handlers see the ID, role, name and permissions
            // already updated together.
            LoginEventHandler?.Invoke();
            return true;
        }

        private UserInfo userInfo = new UserInfo();
    }
}
