/*
 * Shows a modal replacement for the message box, with buttons, focus, icon and labels chosen from
 * a message type. The static ShowDialog and ShowDialogEx entry points build a dialog. Its
 * constructor maps the type through ButtonsOf to a button layout and wires a command for each
 * button that layout uses. The entry points then pick an icon through IconOf unless one is given,
 * fill the button labels from Resource for the chosen language, and block in Window.ShowDialog. A
 * button command stores its result and closes through the Close override, which sets a flag; any
 * other close leaves the flag false, so OnClosing writes a default result from the layout.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using SolveRex.ViewModel;

namespace SolveRex
{
    /// <summary>
    /// MessageDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class MessageDialog
    {
        #region DependencyProperty



        // YesCommandプロパティ用のDependencyProperty
        public static readonly DependencyProperty YesCommandProperty =
            DependencyProperty.Register("YesCommand", typeof(DelegateCommand), typeof(MessageDialog), new PropertyMetadata());

        // NoCommandプロパティ用のDependencyProperty
        public static readonly DependencyProperty NoCommandProperty =
            DependencyProperty.Register("NoCommand", typeof(DelegateCommand), typeof(MessageDialog), new PropertyMetadata());

        // OkCommandプロパティ用のDependencyProperty
        public static readonly DependencyProperty OkCommandProperty =
            DependencyProperty.Register("OkCommand", typeof(DelegateCommand), typeof(MessageDialog), new PropertyMetadata());

        // CancelCommandプロパティ用のDependencyProperty
        public static readonly DependencyProperty CancelCommandProperty =
            DependencyProperty.Register("CancelCommand", typeof(DelegateCommand), typeof(MessageDialog), new PropertyMetadata());

        // ESCKeyCommandプロパティ用のDependencyProperty
        public static readonly DependencyProperty ESCKeyCommandProperty =
            DependencyProperty.Register("ESCKeyCommand", typeof(DelegateCommand), typeof(MessageDialog), new PropertyMetadata());




        // CheckBoxContentプロパティ用のDependencyProperty
        public static readonly DependencyProperty CheckBoxContentProperty =
            DependencyProperty.Register("CheckBoxContent", typeof(string), typeof(MessageDialog), new PropertyMetadata(string.Empty));

        // CheckBoxCheckedプロパティ用のDependencyProperty
        public static readonly DependencyProperty CheckBoxCheckedProperty =
            DependencyProperty.Register("CheckBoxChecked", typeof(bool), typeof(MessageDialog), new PropertyMetadata(false));
        #endregion
        #region PInvoke
        /// <summary>
        /// These user32 imports let OnSourceInitialized adjust the native window after WPF has
        /// created it.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern int GetWindowLong(IntPtr hwnd, int index);

        [DllImport("user32.dll")]
        private static extern int SetWindowLong(IntPtr hwnd, int index, int newStyle);

        [DllImport("user32.dll")]
        private static extern bool SetWindowPos(IntPtr hwnd, IntPtr hwndInsertAfter, int x, int y, int width, int height, uint flags);

        [DllImport("user32.dll")]
        private static extern IntPtr SendMessage(IntPtr hwnd, uint msg, IntPtr wParam, IntPtr lParam);

        /// <summary>
        /// The GWL_EXSTYLE index (-20) selects the extended window style for GetWindowLong and
        /// SetWindowLong. WS_EX_DLGMODALFRAME (0x0001) is OR'd into that style to give the window a
        /// dialog frame.
        /// </summary>
        private const int GWLEXSTYLE = (-20);
        private const int WSEXDLGMODALFRAME = 0x0001;
        /// <summary>
        /// These SetWindowPos flags keep the window's size, position and z-order, and
        /// SWP_FRAMECHANGED applies a style change without moving the window.
        /// </summary>
        private const int SWPNOSIZE = 0x0001;
        private const int SWPNOMOVE = 0x0002;
        private const int SWPNOZORDER = 0x0004;
        private const int SWPFRAMECHANGED = 0x0020;
        /// <summary>
        /// WM_SETICON sets a window icon; a wParam of 1 targets the big icon and 0 the small one.
        /// </summary>
        private const int WMSETICON = 0x0080;

        private const int WSEXTOOLWINDOW = 0x0080;

        /// <summary>
        /// MF_BYCOMMAND is zero, so passing MFDISABLED alone to EnableMenuItem already identifies
        /// the item by its command ID.
        /// </summary>
        private const uint MFBYCOMMAND = 0x00000000;
        private const uint MFDISABLED = 0x00000002;
        /// <summary>
        /// These are standard system-menu command IDs, and SetNoResize disables all four of them.
        /// </summary>
        private const uint SCMAXIMIZE = 0xF030; // maximize
        private const uint SCMINIMIZE = 0xF020; // minimize
        private const uint SCRESTORE = 0xF120;  // restore
        private const uint SCSIZE = 0xF000; // size
        #endregion
        #region member

        /// <summary>
        /// ボタンの選択結果を保持します。
        /// </summary>
        private MessageBoxResult result = MessageBoxResult.None;

        /// <summary>
        /// クローズ状態
        /// </summary>
        private bool close = false;

        /// <summary>
        /// アニメーション
        /// </summary>
        private Storyboard loadingAnimation;

        /// <summary>
        /// 表示するボタンの種類を保持します。
        /// </summary>
        private MessageTypes messageTypes = MessageTypes.None;
        #endregion
        #region public property
        /// <summary>
        /// ボタンの選択結果を取得または設定します。
        /// </summary>
        public MessageBoxResult Result
        {
            // Starts as None. Button commands set it, and OnClosing sets it for closes that bypass
            // the Close override.
            get { return this.result; }
            // The protected setter means code outside the class and its subclasses can only read
            // the outcome.
            protected set { this.result = value; }
        }

        /// <summary>
        /// Yesをクリックした時のコマンドを取得または設定します。
        /// </summary>
        public DelegateCommand YesCommand
        {
            // The constructor assigns each command according to the button layout, and a button
            // the layout does not use gets null.
            get { return (DelegateCommand)GetValue(YesCommandProperty); }
            set { SetValue(YesCommandProperty, value); }
        }

        /// <summary>
        /// Noをクリックした時のコマンドを取得または設定します。
        /// </summary>
        public DelegateCommand NoCommand
        {
            get { return (DelegateCommand)GetValue(NoCommandProperty); }
            set { SetValue(NoCommandProperty, value); }
        }

        /// <summary>
        /// Okをクリックした時のコマンドを取得または設定します。
        /// </summary>
        public DelegateCommand OkCommand
        {
            get { return (DelegateCommand)GetValue(OkCommandProperty); }
            set { SetValue(OkCommandProperty, value); }
        }

        /// <summary>
        /// Cancelをクリックした時のコマンドを取得または設定します。
        /// </summary>
        public DelegateCommand CancelCommand
        {
            get { return (DelegateCommand)GetValue(CancelCommandProperty); }
            set { SetValue(CancelCommandProperty, value); }
        }

        /// <summary>
        /// ESCキーを押した時のコマンドを取得または設定します。
        /// </summary>
        public DelegateCommand ESCKeyCommand
        {
            // The constructor sets this to base.Close, which skips the Close override. The close
            // flag therefore stays false, and OnClosing supplies the default result.
            get { return (DelegateCommand)GetValue(ESCKeyCommandProperty); }
            set { SetValue(ESCKeyCommandProperty, value); }
        }

        /// <summary>
        /// チェックボックスの表示名を取得または設定します
        /// </summary>
        public string CheckBoxContent
        {
            // Defaults to string.Empty. Only the checkbox overload of ShowDialogEx assigns it; the
            // other overload passes string.Empty.
            get { return (string)GetValue(CheckBoxContentProperty); }
            set { SetValue(CheckBoxContentProperty, value); }
        }

        /// <summary>
        /// チェックボックスのチェック状態を取得または設定します
        /// </summary>
        public bool CheckBoxChecked
        {
            // ShowDialogEx reads this back after the modal call returns, to fill its out
            // parameter.
            get { return (bool)GetValue(CheckBoxCheckedProperty); }
            set { SetValue(CheckBoxCheckedProperty, value); }
        }
        #endregion
        #region public enum define

        /// <summary>
        /// ダイアログに表示するメッセージボックスの種類を表します。
        /// </summary>
        public enum MessageTypes
        {
            /// <summary>
            /// ButtonsOf maps None to a layout with no button commands, so the dialog closes only
            /// through ESC, the title bar or code. OnClosing then leaves Result as None.
            /// </summary>
            None,
            /// <summary>
            /// 「OK」ボタンのみ表示する場合に指定します。
            /// </summary>
            OK,

            /// <summary>
            /// 「はい」ボタン、「いいえ」ボタンを表示する場合に指定します。
            /// </summary>
            YesNo,

            /// <summary>
            /// 「OK」ボタン、「キャンセル」ボタンを表示する場合に指定します。
            /// </summary>
            OkCancel,

            /// <summary>
            /// 「はい」ボタン、「いいえ」ボタン、「キャンセル」ボタンを表示する場合に指定します。
            /// </summary>
            YesNoCancel,

            /// <summary>
            /// 「はい」ボタン、「キャンセル」ボタンを表示する場合に指定します。
            /// </summary>
            YesCancel,

            /// <summary>
            /// The names below are the ones the callers use; ButtonsOf gives the buttons each one
            /// shows, and IconOf the icon it shows when the caller passes none.
            /// </summary>
            Ok, OkOnly, OnlyOK, OkDialog, Normal, Message,
            /// <summary>
            /// These are separate enum values, not aliases, and each relies on ButtonsOf and
            /// IconOf. Any value those two methods do not list falls back to an OK layout with no
            /// icon.
            /// </summary>
            OKCancel, OkAndCancel, AcceptCancel, OkNg,
            YesOrNo, SelectYesNoCancel, Ynq,
            Error, ERROR, Information, Info, Informative, Alert, Forbidden,
            Warning, Question, Confirm, Confirmation, Conf,
        }

        /// <summary>
        /// ダイアログの結果を表します。
        /// </summary>
        public enum MessageResults
        {
            None,
        }

        /// <summary>
        /// フォーカスを持たせるボタンを表します。
        /// </summary>
        public enum DefaultButton
        {
            Yes,
            No,
            Cancel,
            /// <summary>
            /// The first button shown (Yes or OK).
            /// </summary>
            Button1 = Yes,
            /// <summary>
            /// First and OK share Yes's value 0, so every switch on DefaultButton treats them as
            /// Yes. In OK/Cancel layouts that value focuses the OK button.
            /// </summary>
            First = Yes,
            OK = Yes,
        }

        /// <summary>
        /// メッセージボックスに表示するアイコンの種類を表します。
        /// </summary>
        public enum MessageBoxIcon
        {
            None,
            Asterisk,
            Error,
            Exclamation,
            Hand,
            Information, 
            Question,
            Warning,
            Stop,
            /// <summary>
            /// SetDialogIcon shows the same system icon for QuestToResetParam as for Question, and
            /// for Stop as for Hand.
            /// </summary>
            QuestToResetParam,
            Loading
        }
        #endregion
        #region override method
        /// <summary>
        /// This runs for every close. The flag is false when the window closes other than through
        /// the Close override, for example by ESC or the title bar, so the result comes from the
        /// layout rather than from a button.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            if (this.close == false)
            {
                // A Warning type maps to YesNo, so closing it with ESC yields No. OkNg maps to
                // OkCancel and yields Cancel. The OK, YesNoCancel and None layouts yield None.
                this.Result = ButtonsOf(this.messageTypes) == MessageTypes.YesNo ? 
                    MessageBoxResult.No : ButtonsOf(this.messageTypes) == MessageTypes.OkCancel || ButtonsOf(this.messageTypes) == MessageTypes.YesCancel ? 
                    MessageBoxResult.Cancel : MessageBoxResult.None;
            }

            // The base call raises the Closing event for any other handlers.
            base.OnClosing(e);
        }

        /// <summary>
        /// The native handle exists only from this point on, so all Win32 changes to the window are
        /// made here and not in the constructor.
        /// </summary>
        protected override void OnSourceInitialized(EventArgs e)
        {
            base.OnSourceInitialized(e);

            IntPtr hwnd = new WindowInteropHelper(this).Handle;
            // The current extended style is read first so the dialog-frame bit is added without
            // clearing the other bits.
            int style = GetWindowLong(hwnd, GWLEXSTYLE);
            SetWindowLong(hwnd, GWLEXSTYLE, (style | WSEXDLGMODALFRAME));

            // Setting both window icons to a null handle, together with the modal-frame style,
            // removes the icon from the title bar.
            SendMessage(hwnd, WMSETICON, new IntPtr(1), System.IntPtr.Zero);
            SendMessage(hwnd, WMSETICON, System.IntPtr.Zero, System.IntPtr.Zero);

            // SWP_FRAMECHANGED makes Windows recompute the frame for the new style. The other
            // flags keep size, position and z-order, so the zero coordinates are ignored.
            const uint flags = SWPNOSIZE | SWPNOMOVE | SWPNOZORDER | SWPFRAMECHANGED;
            SetWindowPos(hwnd, System.IntPtr.Zero, 0, 0, 0, 0, flags);

            // SetNoResize also needs the handle, which is why it runs here.
            this.SetNoResize();
        }
        #endregion
        #region constructor
        /// <summary>
        /// Takes the unmapped message type. The buttons and focus come from its ButtonsOf layout,
        /// and the type itself is kept for OnClosing.
        /// </summary>
        public MessageDialog(MessageTypes type, Window owner, DefaultButton defaultButton)
        {
            // This builds the XAML-defined elements, such as OKButton and YesButton, that the
            // switch below focuses.
            this.InitializeComponent();

            this.Owner = owner;

            this.Loaded += MessageDialog_Loaded;
            // Using base.Close instead of this.Close means ESC closes without setting the close
            // flag, so OnClosing assigns the layout's default result.
            this.ESCKeyCommand = new DelegateCommand(base.Close);

            // Each layout wires commands only for the buttons it uses and focuses one of them. A
            // defaultButton the layout does not have falls back to the layout's first button.
            switch (ButtonsOf(type))
            {
                case MessageTypes.None:
                    this.YesCommand = null;
                    this.NoCommand = null;
                    this.OkCommand = null;
                    this.CancelCommand = null;
                    break;
                case MessageTypes.OK:
                    this.YesCommand = null;
                    this.NoCommand = null;
                    this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
                    this.CancelCommand = null;
                    // OK-only layouts ignore defaultButton.
                    this.OKButton.Focus();
                    break;
                case MessageTypes.YesNo:
                    this.YesCommand = new DelegateCommand(this.ExecuteYesCommand);
                    this.NoCommand = new DelegateCommand(this.ExecuteNoCommand);
                    this.OkCommand = null;
                    this.CancelCommand = null;
                    switch(defaultButton)
                    {
                        case DefaultButton.Yes:
                            this.YesButton.Focus();
                            break;
                        case DefaultButton.No:
                            this.NoButton.Focus();
                            break;
                        // This layout has no Cancel button, so focus falls back to Yes.
                        case DefaultButton.Cancel:
                            this.YesButton.Focus();
                            break;
                        default:
                            this.YesButton.Focus();
                            break;
                    }
                    break;
                case MessageTypes.OkCancel:
                    this.YesCommand = null;
                    this.NoCommand = null;
                    this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
                    this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
                    switch (defaultButton)
                    {
                        case DefaultButton.Yes:
                            this.OKButton.Focus();
                            break;
                        // Yes and No both map to OK here, the first button of this layout.
                        case DefaultButton.No:
                            this.OKButton.Focus();
                            break;
                        case DefaultButton.Cancel:
                            this.CancelButton.Focus();
                            break;
                        default:
                            this.OKButton.Focus();
                            break;
                    }
                    break;
                case MessageTypes.YesNoCancel:
                    this.YesCommand = new DelegateCommand(this.ExecuteYesCommand);
                    this.NoCommand = new DelegateCommand(this.ExecuteNoCommand);
                    this.OkCommand = null;
                    this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
                    switch (defaultButton)
                    {
                        case DefaultButton.Yes:
                            this.YesButton.Focus();
                            break;
                        case DefaultButton.No:
                            this.NoButton.Focus();
                            break;
                        case DefaultButton.Cancel:
                            this.CancelButton.Focus();
                            break;
                        default:
                            this.YesButton.Focus();
                            break;
                    }
                    break;
                case MessageTypes.YesCancel:
                    this.YesCommand = new DelegateCommand(this.ExecuteYesCommand);
                    this.NoCommand = null;
                    this.OkCommand = null;
                    this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
                    // This layout has no No button, so any value other than Cancel focuses Yes.
                    if (defaultButton == DefaultButton.Cancel)
                    {
                        this.CancelButton.Focus();
                    }
                    else
                    {
                        this.YesButton.Focus();
                    }
                    break;
            }
            // The type is stored unmapped, and OnClosing applies ButtonsOf again at close time.
            this.messageTypes = type;
            // The storyboard must be loaded here, before the static entry points call
            // SetDialogIcon, because the Loading icon starts it.
            this.loadingAnimation = (Storyboard)this.Resources["LoadingAnimation"];
        }

        #endregion

        #region public Method

        /// <summary>
        /// ダイアログ(メッセージボックスの代替)を表示します
        /// </summary>
        /// <param name="type">メッセージボックスの種類</param>
        /// <param name="message">メッセージ</param>
        /// <param name="owner">メッセージボックスを発行するウィンドウ</param>
        /// <param name="defaultButton">フォーカスを持たせるボタン</param>
        /// <param name="title">タイトル</param>
        /// <param name="iconType">アイコンの種類</param>
        /// <param name="culture">言語 1033(英語)/1042(韓国語)/1041(日本語)/2052(簡体中国語)</param>
        /// <returns>結果(Yes/No/OK/キャンセル)</returns>
        public static MessageBoxResult ShowDialog(MessageTypes type,
            string message,
            Window owner = null,
            DefaultButton defaultButton = DefaultButton.Yes,
            string title = "",
            MessageBoxIcon iconType = MessageBoxIcon.None,
            int culture = 0)
        {
            // By this point the constructor has already wired commands and focus for the layout,
            // before any text is set.
            MessageDialog dialog = new MessageDialog(type, owner, defaultButton);

            dialog.Title = title;
            dialog.message.Text = message;
            // An explicit icon wins, and None falls back to the type's default. For example,
            // Question with MessageBoxIcon.None shows the Question icon, while Question with
            // Warning shows Warning.
            SetDialogIcon(dialog, iconType == MessageBoxIcon.None ? IconOf(type) : iconType);

            // 0 means the process default culture. DefaultThreadCurrentCulture is null unless it
            // has been set somewhere; while it is null the current culture is used.
            var lang = culture != 0 ? culture : (System.Globalization.CultureInfo.DefaultThreadCurrentCulture ?? System.Globalization.CultureInfo.CurrentCulture).LCID;

            // All four buttons are relabelled whatever the layout. For example, culture 0 on a
            // thread whose culture is ja-JP gives LCID 1041 and Japanese labels, while an LCID
            // missing from Resource's table gives English.
            dialog.OKButton.Content = Resource.GetResource(lang, Resource.ResourceId.OK);
            dialog.CancelButton.Content = Resource.GetResource(lang, Resource.ResourceId.Cancel);
            dialog.YesButton.Content = Resource.GetResource(lang, Resource.ResourceId.Yes);
            dialog.NoButton.Content = Resource.GetResource(lang, Resource.ResourceId.No);

            // ダイアログを表示
            dialog.ShowDialog();

            // Window.ShowDialog blocks until the window closes, so Result is final here: it was
            // set either by a button command or by OnClosing.
            return dialog.Result;
        }

        /// <summary>
        /// ダイアログ(メッセージボックスの代替)を表示します
        /// </summary>
        /// <param name="type">メッセージボックスの種類</param>
        /// <param name="msg">メッセージ</param>
        /// <param name="parent">メッセージボックスを発行するウィンドウ</param>
        /// <param name="buttonLabels">ボタン名<para>配列0 [OK/はい]配列1 [いいえ/キャンセル]の順</para><para>使わないボタンは""で渡します。</para></param>
        /// <param name="icon">アイコンの種類</param>
        /// <param name="culture">言語 1033(英語)/1042(韓国語)/1041(日本語)/2052(簡体中国語)</param>
        /// <returns>結果(Yes/No/OK/キャンセル)</returns>
        public static MessageBoxResult ShowDialogEx(MessageTypes type,
            string msg,
            Window parent,
            string[] buttonLabels,
            MessageBoxIcon icon = MessageBoxIcon.None,
            int culture = 0)
        {
            // This overload passes an empty checkbox label and discards the out value.
            bool isCheckResult;
            return ShowDialogEx(type, msg, parent, buttonLabels, string.Empty, out isCheckResult, icon, culture);
        }

        /// <summary>
        /// ダイアログ(メッセージボックスの代替)を表示します
        /// </summary>
        /// <param name="type">メッセージボックスの種類</param>
        /// <param name="message">メッセージ</param>
        /// <param name="owner">メッセージボックスを発行するウィンドウ</param>
        /// <param name="buttonContents">ボタン名<para>配列0 [OK/はい]配列1 [いいえ/キャンセル]の順</para><para>使わないボタンは""で渡します。</para></param>
        /// <param name="checkBoxContent">チェックボックスの表示名</param>
        /// <param name="isCheckResult">結果(ダイアログ表示後のチェックボックスの値を出力します)</param>
        /// <param name="iconType">アイコンの種類</param>
        /// <param name="culture">言語 1033(英語)/1042(韓国語)/1041(日本語)/2052(簡体中国語)</param>
        /// <returns>結果(Yes/No/OK/キャンセル)</returns>
        public static MessageBoxResult ShowDialogEx(MessageTypes type,
            string message,
            Window owner,
            string[] buttonContents,
            string checkBoxContent,
            out bool isCheckResult,
            MessageBoxIcon iconType = MessageBoxIcon.None,
            int culture = 0)
        {
            // ShowDialogEx always focuses the layout's first button, since it passes
            // DefaultButton.Yes.
            MessageDialog dialog = new MessageDialog(type, owner, DefaultButton.Yes);

            dialog.message.Text = message;
            dialog.CheckBoxContent = checkBoxContent;
            // The out parameter is assigned up front because it must be set on every path. It is
            // overwritten after the dialog closes.
            isCheckResult = false;

            SetDialogIcon(dialog, iconType == MessageBoxIcon.None ? IconOf(type) : iconType);

            var lang = culture != 0 ? culture : (System.Globalization.CultureInfo.DefaultThreadCurrentCulture ?? System.Globalization.CultureInfo.CurrentCulture).LCID;

            // The localized labels go in first, and the switch below overrides only the caller's
            // non-empty entries.
            dialog.OKButton.Content = Resource.GetResource(lang, Resource.ResourceId.OK);
            dialog.CancelButton.Content = Resource.GetResource(lang, Resource.ResourceId.Cancel);
            dialog.YesButton.Content = Resource.GetResource(lang, Resource.ResourceId.Yes);
            dialog.NoButton.Content = Resource.GetResource(lang, Resource.ResourceId.No);

            // buttonContents must be non-null for every layout except None, because each case
            // reads Length. An array shorter than the layout's button count is ignored entirely.
            // For example, YesNoCancel with {"Save", "", "Back"} shows Save, the localized No and
            // Back, but the same layout with only two entries keeps all three localized labels.
            switch (ButtonsOf(type))
            {
                // Entries are matched by position: index 0 is OK or Yes, then No, then Cancel,
                // skipping any button the layout does not have.
                case MessageTypes.OK:
                    if (buttonContents.Length >= 1)
                    {
                        // A null entry is not equal to string.Empty, so it is assigned and the
                        // button shows no text.
                        if (buttonContents[0] != string.Empty)
                        {
                            dialog.OKButton.Content = buttonContents[0];
                        }
                    }
                    break;
                case MessageTypes.YesNo:
                    if (buttonContents.Length >= 2)
                    {
                        if (buttonContents[0] != string.Empty)
                        {
                            dialog.YesButton.Content = buttonContents[0];
                        }
                        if (buttonContents[1] != string.Empty)
                        {
                            dialog.NoButton.Content = buttonContents[1];
                        }
                    }
                    break;
                case MessageTypes.OkCancel:
                    if (buttonContents.Length >= 2)
                    {
                        if (buttonContents[0] != string.Empty)
                        {
                            dialog.OKButton.Content = buttonContents[0];
                        }
                        if (buttonContents[1] != string.Empty)
                        {
                            dialog.CancelButton.Content = buttonContents[1];
                        }
                    }
                    break;
                case MessageTypes.YesCancel:
                    if (buttonContents.Length >= 2)
                    {
                        if (buttonContents[0] != string.Empty)
                        {
                            dialog.YesButton.Content = buttonContents[0];
                        }
                        if (buttonContents[1] != string.Empty)
                        {
                            dialog.CancelButton.Content = buttonContents[1];
                        }
                    }
                    break;
                case MessageTypes.YesNoCancel:
                    if (buttonContents.Length >= 3)
                    {
                        if (buttonContents[0] != string.Empty)
                        {
                            dialog.YesButton.Content = buttonContents[0];
                        }
                        if (buttonContents[1] != string.Empty)
                        {
                            dialog.NoButton.Content = buttonContents[1];
                        }
                        if (buttonContents[2] != string.Empty)
                        {
                            dialog.CancelButton.Content = buttonContents[2];
                        }
                    }
                    break;
            }

            // ダイアログを表示
            dialog.ShowDialog();

            // This is read after the modal call returns, so it holds the checkbox state at the
            // moment the dialog closed.
            isCheckResult = dialog.CheckBoxChecked;
            return dialog.Result;
        }

        /// <summary>
        /// リサイズを不可にします
        /// </summary>
        public void SetNoResize()
        {
            // This needs the native handle, so it must run after the handle exists;
            // OnSourceInitialized calls it.
            IntPtr hwnd = new WindowInteropHelper(this).Handle;
            // With bRevert false, GetSystemMenu returns the window's own system menu for editing
            // instead of resetting it to the default.
            IntPtr menu = NativeMethods.GetSystemMenu(hwnd, false);

            // 最大化、サイズ変更、最小化、元に戻すを無効化します。
            NativeMethods.EnableMenuItem(menu, SCMAXIMIZE, MFDISABLED);
            NativeMethods.EnableMenuItem(menu, SCSIZE, MFDISABLED);
            NativeMethods.EnableMenuItem(menu, SCMINIMIZE, MFDISABLED);
            NativeMethods.EnableMenuItem(menu, SCRESTORE, MFDISABLED);
        }

        /// <summary>
        /// ダイアログを閉じます
        /// </summary>
        new public void Close()
        {
            // The flag is set before base.Close so that OnClosing, which runs during the close,
            // keeps the result a button command has already stored. Because this method uses
            // 'new', it applies only to calls made through a MessageDialog reference; calls
            // through base or a Window reference skip the flag.
            this.close = true;
            base.Close();
        }
        #endregion
        #region private static method

        /// <summary>
        /// The button layout a message type shows: None, OK, YesNo, OkCancel, YesNoCancel or
        /// YesCancel.
        /// </summary>
        public static MessageTypes ButtonsOf(MessageTypes type)
        {
            // Normalizes any type to one of six layouts. For example, Confirm becomes YesNo, OkNg
            // becomes OkCancel and Ynq becomes YesNoCancel. OK and every unlisted name, such as
            // Error or Information, fall to the OK layout.
            switch (type)
            {
                case MessageTypes.None:
                case MessageTypes.YesNo:
                case MessageTypes.OkCancel:
                case MessageTypes.YesNoCancel:
                case MessageTypes.YesCancel:
                    return type;
                case MessageTypes.YesOrNo:
                case MessageTypes.Warning:
                case MessageTypes.Question:
                case MessageTypes.Confirm:
                case MessageTypes.Confirmation:
                case MessageTypes.Conf:
                    return MessageTypes.YesNo;
                case MessageTypes.OKCancel:
                case MessageTypes.OkAndCancel:
                case MessageTypes.AcceptCancel:
                case MessageTypes.OkNg:
                    return MessageTypes.OkCancel;
                case MessageTypes.SelectYesNoCancel:
                case MessageTypes.Ynq:
                    return MessageTypes.YesNoCancel;
                default:
                    return MessageTypes.OK;
            }
        }

        /// <summary>
        /// The icon a message type shows when the caller gives none.
        /// </summary>
        public static MessageBoxIcon IconOf(MessageTypes type)
        {
            // This works independently of ButtonsOf. For example, Warning gives YesNo buttons with
            // the Warning icon, Ynq gives YesNoCancel with Question, and unlisted names such as OK
            // or OkNg show no icon.
            switch (type)
            {
                case MessageTypes.Error:
                case MessageTypes.ERROR:
                    return MessageBoxIcon.Error;
                case MessageTypes.Information:
                case MessageTypes.Info:
                case MessageTypes.Informative:
                    return MessageBoxIcon.Information;
                case MessageTypes.Alert:
                    return MessageBoxIcon.Exclamation;
                case MessageTypes.Forbidden:
                    return MessageBoxIcon.Hand;
                case MessageTypes.Warning:
                    return MessageBoxIcon.Warning;
                case MessageTypes.Question:
                case MessageTypes.Confirm:
                case MessageTypes.Confirmation:
                case MessageTypes.Conf:
                case MessageTypes.Ynq:
                    return MessageBoxIcon.Question;
                default:
                    return MessageBoxIcon.None;
            }
        }

        internal static void SetDialogIcon(MessageDialog dialog, MessageBoxIcon iconType)
        {
            Icon icon = null;

            // Both image elements are hidden first, so at most the one chosen below ends up
            // visible.
            dialog.Icon_1.Visibility = Visibility.Collapsed;
            dialog.WaitIcon.Visibility = Visibility.Collapsed;

            switch (iconType)
            {
                case MessageBoxIcon.Asterisk:
                    icon = SystemIcons.Asterisk;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Error:
                    icon = SystemIcons.Error;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Exclamation:
                    icon = SystemIcons.Exclamation;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Hand:
                case MessageBoxIcon.Stop:
                    icon = SystemIcons.Hand;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Information:
                    icon = SystemIcons.Information;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Question:
                case MessageBoxIcon.QuestToResetParam:
                    icon = SystemIcons.Question;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Warning:
                    icon = SystemIcons.Warning;
                    dialog.Icon_1.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.Loading:
                    // This relies on the constructor having already read loadingAnimation from the
                    // resources.
                    dialog.loadingAnimation.Begin();
                    dialog.WaitIcon.Visibility = Visibility.Visible;
                    break;
                case MessageBoxIcon.None:
                    break;
            }

            // Only the system-icon cases set icon, so Loading and None skip the conversion.
            if (icon != null)
            {
                // Converting a clone means the Dispose call below never touches the shared
                // SystemIcons instance.
                icon = (Icon)icon.Clone();
                // Int32Rect.Empty converts the whole icon, and the empty size options keep its
                // native size.
                dialog.Icon_1.Source = Imaging.CreateBitmapSourceFromHIcon(icon.Handle,
                    Int32Rect.Empty,
                    BitmapSizeOptions.FromEmptyOptions());

                // Called on the copy of the SystemIcons icon after it has been converted to a
                // bitmap.
                icon.Dispose();
            }
        }


        #endregion

        #region EventMethod
        private void MessageDialog_Loaded(object sender, RoutedEventArgs e)
        {

        }

        private void MessageDialog_LocationChanged(object sender, EventArgs e)
        {
        }

        private void MessageDialog_SizeChanged(object sender, SizeChangedEventArgs e)
        {
        }

        private void MessageDialog_PreviewMouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Lets the dialog be dragged by pressing the left button anywhere in it. Handling the
            // preview event means this runs before child controls see the press.
            base.DragMove();
        }

        private void MessageDialog_StateChanged(object sender, EventArgs e)
        {
            // Copies the dialog's window state, such as minimized, onto the owner window. It reads
            // Owner, so it expects one to be set.
            this.Owner.WindowState = this.WindowState;
        }
        #endregion
        #region ExecuteCommand
        /// <summary>
        /// Each command stores its result before calling the Close override, whose flag stops
        /// OnClosing from replacing that result.
        /// </summary>
        private void ExecuteYesCommand()
        {
            this.Result = MessageBoxResult.Yes;
            this.Close();
        }

        private void ExecuteNoCommand()
        {
            this.Result = MessageBoxResult.No;
            this.Close();
        }

        private void ExecuteOkCommand()
        {
            this.Result = MessageBoxResult.OK;
            this.Close();
        }

        private void ExecuteCancelCommand()
        {
            this.Result = MessageBoxResult.Cancel;
            this.Close();
        }
        #endregion

        #region Native Methods

        /// <summary>
        /// Holds the user32 entry points that SetNoResize uses for the system menu.
        /// </summary>
        private static class NativeMethods
        {
            [DllImport("user32.dll")]
            internal static extern int GetWindowLong(IntPtr hwnd, int index);

            [DllImport("user32.dll")]
            internal static extern int SetWindowLong(IntPtr hwnd, int index, int newStyle);

            [DllImport("user32.dll")]
            internal static extern bool SetWindowPos(IntPtr hwnd, IntPtr hwndInsertAfter, int x, int y, int width, int height, uint flags);

            [DllImport("user32.dll")]
            internal static extern IntPtr SendMessage(IntPtr hwnd, uint msg, IntPtr wParam, IntPtr lParam);

            [DllImport("user32.dll")]
            internal static extern bool EnableMenuItem(IntPtr hMenu, uint uIDEnableItem, uint uEnable);

            [DllImport("user32.dll")]
            internal static extern IntPtr GetSystemMenu(IntPtr hWnd, bool bRevert);
        }
        #endregion

        /// <summary>
        /// リソース定義4言語対応(暫定対応)
        /// </summary>
        internal static class Resource
        {
            /// <summary>
            /// These values double as indexes into each language list, so the list order must
            /// match: OK 0, Cancel 1, Yes 2, No 3.
            /// </summary>
            internal enum ResourceId
            {
                OK,
                Cancel,
                Yes,
                No,
            }

            /// <summary>
            /// 言語IDから名称を取得します
            /// </summary>
            /// <param name="cultureID">言語ID</param>
            /// <param name="id">名称を識別するID</param>
            /// <returns>指定された言語の名称</returns>
            internal static string GetResource(int cultureID, ResourceId id)
            {
                // These are the LCIDs the switch recognizes. Any other value, including a neutral
                // culture's LCID, falls through to the English default branch.
                const int en_US = 1033;  //英語(アメリカ合衆国)
                const int ko_KR = 1042;  //韓国語(韓国)
                const int ja_JP = 1041;  //日本語(日本)
                const int zh_CN = 2052;  //簡体中国語(中華人民共和国)

                // The lists are rebuilt on every call. For example, GetResource(1042,
                // ResourceId.Yes) takes index 2 of the Korean list.
                List<string> list_en_US = new List<string>()
                {
                    "OK",
                    "Cancel",
                    "Yes",
                    "No"
                };

                List<string> list_ja_JP = new List<string>()
                {
                    "OK",
                    "キャンセル",
                    "はい",
                    "いいえ"
                };

                List<string> list_zh_CN = new List<string>()
                {
                    "OK",
                    "取消",
                    "是",
                    "否"
                };

                List<string> list_ko_KR = new List<string>()
                {
                    "OK",
                    "취소",
                    "예",
                    "아니요"
                };

                switch (cultureID)
                {
                    case ja_JP:
                        return list_ja_JP[(int)id];

                    case zh_CN:
                        return list_zh_CN[(int)id];

                    case ko_KR:
                        return list_ko_KR[(int)id];

                    case en_US:
                    default:
                        return list_en_US[(int)id];
                }
            }
        }
    }
}
