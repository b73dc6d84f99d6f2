/*
 * Hosts a GantryTableDialogVm in a window whose frame is locked down through Win32 calls. As in
 * the comment dialog, the constructor subscribes to the view model's close and message-box events
 * when DataContext already holds that view model. Once the native handle exists,
 * OnSourceInitialized adds the modal-frame extended style, clears the big and small icons and
 * forces a frame redraw. It then calls SetNoResize to gray out maximize, size, minimize and
 * restore in the system menu. A state-change handler keeps the Owner window's state equal to this
 * window's state.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;
using SolveRex;
using Gantry.ViewModel;
using Gantry.ViewModel.Dialogs;

namespace Gantry.View.Dialogs
{
    /// <summary>
    /// GantryTableDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class GantryTableDialog : Window
    {
        //=============================================================================================
        // Public Member
        //=============================================================================================
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public GantryTableDialog()
        {
            InitializeComponent();

            // Subscription happens only here, so a view model assigned to DataContext later gets
            // no handlers.
            GantryTableDialogVm dataContext = this.DataContext as GantryTableDialogVm;
            if (dataContext != null)
            {
                dataContext.CloseWindowEvent += this.CloseWindow;
                dataContext.ShowMessageDialogEvent += this.ShowMessageDialog;
            }
        }

        /// <summary>
        /// 最大,最小,リサイズ不可
        /// </summary>
        public void SetNoResize()
        {
            // WindowInteropHelper.Handle is IntPtr.Zero until the native window is created, so
            // this method only has an effect after source initialization, which is why
            // OnSourceInitialized calls it. Passing false to GetSystemMenu returns the window's
            // own menu for modification rather than resetting it to the default.
            var hMenu = NativeMethods.GetSystemMenu(new WindowInteropHelper(this).Handle, false);

            // MFBYCOMMAND is zero, so each second argument is read as a command ID; MFDISABLED
            // grays the entry, which leaves it visible but not selectable.
            NativeMethods.EnableMenuItem(hMenu, SCMAXIMIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCSIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCMINIMIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCRESTORE, MFBYCOMMAND | MFDISABLED);
        }

        /// <summary>
        /// リサイズ不可、最小化ボタンを非表示
        /// </summary>
        /// <param name="e"></param>
        protected override void OnSourceInitialized(EventArgs e)
        {
            // The base call comes first so the HwndSource exists; the handle is not available in
            // the constructor, which is why the style changes live in this override.
            base.OnSourceInitialized(e);
            IntPtr hWnd = new WindowInteropHelper(this).Handle;
            // GWLEXSTYLE reads the current extended styles, which are OR-ed with the modal-frame
            // bit below so that all existing bits are kept.
            int exStyle = NativeMethods.GetWindowLong(hWnd, GWLEXSTYLE);

            // 最小化ボタン非表示
            NativeMethods.SetWindowLong(hWnd, GWLEXSTYLE, exStyle | WSEXDLGMODALFRAME);
            // WM_SETICON with wParam 1 targets the big icon and with 0 the small one; a zero
            // lParam removes each, so the title bar shows no icon.
            NativeMethods.SendMessage(hWnd, WMSETICON, new IntPtr(1), IntPtr.Zero);
            NativeMethods.SendMessage(hWnd, WMSETICON, IntPtr.Zero, IntPtr.Zero);
            // Style changes made with SetWindowLong are not drawn until the frame is recalculated.
            // SWPFRAMECHANGED triggers that recalculation, while NOSIZE, NOMOVE and NOZORDER make
            // the zero position, size and insert-after arguments unused.
            NativeMethods.SetWindowPos(hWnd, IntPtr.Zero, 0, 0, 0, 0, SWPNOSIZE | SWPNOMOVE | SWPNOZORDER | SWPFRAMECHANGED);

            //最大,最小,リサイズ不可
            SetNoResize();
        }

        //=============================================================================================
        // Private Method
        //=============================================================================================
        /// <summary>
        /// 委譲　ウィンドウ閉じる
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseWindow(object sender, EventArgs e)
        {
            // Raised by the view model through CloseWindowEvent; the sender and arguments are not
            // used.
            this.Close();
        }

        /// <summary>
        /// メッセージ ダイアログ 表示
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param> 
        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            string[] buttonLabels;

            // None and any value not listed produce an empty label array. The other types get one
            // to three localized labels, in Yes/No/Cancel or OK/Cancel order.
            switch (args.Type)
            {
                case MessageDialog.MessageTypes.YesNo:
                    buttonLabels = new string[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo };
                    break;
                case MessageDialog.MessageTypes.YesNoCancel:
                    buttonLabels = new string[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo, Properties.Resources.MsgDlgCancel };
                    break;
                case MessageDialog.MessageTypes.OkCancel:
                    buttonLabels = new string[] { Properties.Resources.MsgDlgOk, Properties.Resources.MsgDlgCancel };
                    break;
                case MessageDialog.MessageTypes.Information:
                    buttonLabels = new string[] { Properties.Resources.MsgDlgOk };
                    break;

                case MessageDialog.MessageTypes.None:
                default:
                    buttonLabels = new string[] { };
                    break;
            }

            // Writing into args.Result returns the chosen answer to the view model that raised the
            // event once this synchronous handler finishes.
            args.Result = MessageDialog.ShowDialogEx(
                type: args.Type,
                msg: args.Message,
                parent: this,
                buttonLabels: buttonLabels,
                icon: MessageDialog.MessageBoxIcon.None);
        }

        /// <summary>
        /// ウィンドウ状態切り替え
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MessageDialog_StateChanged(object sender, EventArgs e)
        {
            // Copies this window's state onto its Owner, so minimizing or restoring the dialog
            // does the same to the window that owns it.
            this.Owner.WindowState = this.WindowState;
        }

        //=============================================================================================
        // NativeMethods
        //=============================================================================================
        private static class NativeMethods
        {
            /// <summary>
            /// Thin user32 imports; only OnSourceInitialized and SetNoResize call them, each
            /// passing the handle obtained from WindowInteropHelper.
            /// </summary>
            [DllImport("user32.dll")]
            internal static extern int GetWindowLong(IntPtr hwnd, int index);

            [DllImport("user32.dll")]
            internal static extern int SetWindowLong(IntPtr hwnd, int index, int newStyle);

            [DllImport("user32.dll")]
            internal static extern bool SetWindowPos(IntPtr hwnd, IntPtr hwndInsertAfter, int x, int y, int width, int height, uint flags);

            [DllImport("user32.dll")]
            internal static extern IntPtr SendMessage(IntPtr hwnd, uint msg, IntPtr wParam, IntPtr lParam);

            [DllImport("user32.dll")]
            internal static extern Boolean EnableMenuItem(IntPtr hMenu, uint uIDEnableItem, uint uEnable);

            [DllImport("user32.dll")]
            internal static extern IntPtr GetSystemMenu(IntPtr hWnd, Boolean bRevert);
        }

        //=============================================================================================
        // Private Member Valiable
        //=============================================================================================
        //Window関連
        private const Int32 GWLEXSTYLE = (-20);    //拡張ウィンドウ =プロシージャオフセット
        private const Int32 WSEXDLGMODALFRAME = 0x00000001; // 最小化ボタン表示
        /// <summary>
        /// The four SWP values are distinct bits, combined with OR for the single SetWindowPos call
        /// in OnSourceInitialized.
        /// </summary>
        private const Int32 SWPNOSIZE = 0x0001;    //サイズ指定不要
        private const Int32 SWPNOMOVE = 0x0002;    //移動不要
        private const Int32 SWPNOZORDER = 0x0004;    //Zオーダー不要
        private const Int32 SWPFRAMECHANGED = 0x0020;    //フレーム更新
        private const Int32 WMSETICON = 0x0080;    //ダイアログアイコン更新
        private const Int32 WSEXTOOLWINDOW = 0x00000080; // ツールウィンドウスタイル(タスクバーに表示されない)

        //最大化等ウィンドウ制御
        private const UInt32 MFBYCOMMAND = 0x00000000;   // メニュー項目のコマンドIDで指定
        private const UInt32 MFDISABLED = 0x00000002;   // メニュー項目を選択不可・淡色表示
        /// <summary>
        /// System-menu command IDs handed to EnableMenuItem by SetNoResize; they are matched as
        /// commands because MFBYCOMMAND is zero.
        /// </summary>
        private const UInt32 SCMAXIMIZE = 0xf030;   // ウィンドウの最大化
        private const UInt32 SCMINIMIZE = 0xf020;   //Window最小化
        private const UInt32 SCRESTORE = 0xf120;   //Windows元に戻す
        private const UInt32 SCSIZE = 0xf000;   //Windowサイズ変更
    }
}
