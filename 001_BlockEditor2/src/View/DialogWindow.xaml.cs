/*
 * Hosts one dialog page as a modal window. The constructor gives the page view model to the
 * window's own view model and fills delegates on the page view model with this window's methods
 * for closing, messages, the splash and nested dialogs, so the page drives the window through
 * them. When the native handle is created, the window adds the modal-frame extended style and
 * clears its icons through Win32 calls, and SetNoResize also disables the sizing commands in the
 * system menu. Back, forward and refresh navigation in the hosted frame is cancelled, and nested
 * dialogs are owned by the window that opened them.
 */
using System;
using System.Runtime.InteropServices;
using System.Windows;
using System.Windows.Interop;
using System.Windows.Navigation;
using System.Windows.Threading;
using BlockEditor2.ViewModel;
using BlockEditor2.ViewModel.Dialogs;
using SolveRex;
using SolveRex.Dialogs;

namespace BlockEditor2.View
{
    /// <summary>
    /// DialogWindow
    /// </summary>
    public partial class DialogWindow : Window
    {
        private const int GWLEXSTYLE = -20;

        private const int WSEXDLGMODALFRAME = 1;

        private const int SWPNOSIZE = 1;

        private const int SWPNOMOVE = 2;

        private const int SWPNOZORDER = 4;

        private const int SWPFRAMECHANGED = 32;

        private const int WMSETICON = 128;

        private const int WSEXTOOLWINDOW = 128;

        private const uint MFBYCOMMAND = 0;

        private const uint MFDISABLED = 2;

        private const uint SCMAXIMIZE = 61488U;

        private const uint SCMINIMIZE = 61472U;

        private const uint SCRESTORE = 61728U;

        private const uint SCSIZE = 61440U;

        private SplashDialog splash;

        public DialogWindow(IDialogVm pageVm, SolveRex.TitleBar.ButtonVisibility visibility = SolveRex.TitleBar.ButtonVisibility.Close)
        {
            // After InitializeComponent the data context must be a DialogWindowVm, or the cast on
            // the next line throws.
            InitializeComponent();
            ((DialogWindowVm)DataContext).DialogPageVm = pageVm;
            // These delegates are the only way the page view model reaches this window, so each
            // one must be set before the page runs.
            pageVm.CloseDialogWindow = CloseDialogWindow;
            pageVm.ShowMessageDialog = ShowMessageDialog;
            pageVm.ShowSplash = ShowSplash;
            pageVm.CloseSplash = CloseSplash;
            pageVm.ShowDialogWindow = ShowDialogWindow;
        }

        public virtual MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type)
        {
            // Button1 is the default button, and the user's choice is returned to the calling page
            // view model.
            return MessageDialog.ShowDialog(type, message, this, MessageDialog.DefaultButton.Button1, "", MessageDialog.MessageBoxIcon.None, 0);
        }

        public virtual void ShowSplash(string message, Action cancelAction)
        {
            // Only one splash is open at a time; a repeated call while one is shown is ignored,
            // including its new message.
            if (splash == null)
            {
                splash = new SplashDialog(this);
                splash.Show(message, cancelAction, "", true);
            }
        }

        public virtual void CloseSplash()
        {
            // This does nothing when no splash is open, and clearing the field lets a later
            // ShowSplash open a new one.
            if (splash != null)
            {
                splash.Close(0);
                splash = null;
            }
        }

        public virtual void ShowDialogWindow(IDialogVm dwVm)
        {
            dialogWindow = new DialogWindow(dwVm, SolveRex.TitleBar.ButtonVisibility.Close);
            dialogWindow.Owner = this;
            // Invoke runs synchronously and the nested dialog is modal, so this window is
            // reactivated only after the nested dialog closes.
            dialogWindow.Dispatcher.Invoke(new Action(() =>
            {
                dialogWindow.ShowDialog();
            }), DispatcherPriority.Loaded);
            Activate();
            dialogWindow = null;
        }

        public void SetNoResize()
        {
            ResizeMode = ResizeMode.NoResize;
            // The window handle exists only after source initialization, so this method must be
            // called after that point to affect the system menu.
            IntPtr hwnd = new WindowInteropHelper(this).Handle;
            IntPtr hMenu = NativeMethods.GetSystemMenu(hwnd, false);
            // Disabling maximize, size, minimize and restore in the system menu keeps those
            // commands unavailable from the system menu as well as from the resize grip.
            NativeMethods.EnableMenuItem(hMenu, SCMAXIMIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCSIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCMINIMIZE, MFBYCOMMAND | MFDISABLED);
            NativeMethods.EnableMenuItem(hMenu, SCRESTORE, MFBYCOMMAND | MFDISABLED);
        }

        public void CloseDialogWindow()
        {
            // After closing, the owner is activated, and Topmost is set and then cleared to bring
            // it to the front without leaving it always on top.
            Close();
            Owner.Activate();
            Owner.Topmost = true;
            Owner.Topmost = false;
            Owner.Focus();
        }

        protected override void OnSourceInitialized(EventArgs e)
        {
            base.OnSourceInitialized(e);
            IntPtr hwnd = new WindowInteropHelper(this).Handle;
            // The modal-frame bit is ORed into the existing extended styles, so the other style
            // bits are kept.
            int extendedStyle = NativeMethods.GetWindowLong(hwnd, GWLEXSTYLE);
            NativeMethods.SetWindowLong(hwnd, GWLEXSTYLE, extendedStyle | WSEXDLGMODALFRAME);
            // WM_SETICON with a null icon for the big icon (wParam 1) and then the small icon
            // (wParam 0) removes both icons from the frame.
            NativeMethods.SendMessage(hwnd, WMSETICON, new IntPtr(1), IntPtr.Zero);
            NativeMethods.SendMessage(hwnd, WMSETICON, IntPtr.Zero, IntPtr.Zero);
            // No move, size or z-order change is made; the frame-changed flag only makes the
            // window apply the new style.
            NativeMethods.SetWindowPos(hwnd, IntPtr.Zero, 0, 0, 0, 0, SWPNOMOVE | SWPNOSIZE | SWPNOZORDER | SWPFRAMECHANGED);
        }

        private void DialogFrame_Navigating(object sender, NavigatingCancelEventArgs e)
        {
            // Only history-style navigation is cancelled, so the frame shows only pages reached by
            // new navigation.
            switch (e.NavigationMode)
            {
                case NavigationMode.Back:
                case NavigationMode.Forward:
                case NavigationMode.Refresh:
                    e.Cancel = true;
                    break;
            }
        }

        /// <summary>
        /// P/Invoke declarations for the user32 functions that the style, icon and system-menu
        /// changes above use.
        /// </summary>
        private static class NativeMethods
        {
            [DllImport("user32.dll", EntryPoint = "GetWindowLong")]
            internal static extern int GetWindowLong(IntPtr hwnd, int index);

            [DllImport("user32.dll", EntryPoint = "SetWindowLong")]
            internal static extern int SetWindowLong(IntPtr hwnd, int index, int newStyle);

            [DllImport("user32.dll", EntryPoint = "SetWindowPos")]
            internal static extern bool SetWindowPos(IntPtr hwnd, IntPtr hwndInsertAfter, int x, int y, int width, int height, uint flags);

            [DllImport("user32.dll", EntryPoint = "SendMessage")]
            internal static extern IntPtr SendMessage(IntPtr hwnd, uint msg, IntPtr wParam, IntPtr lParam);

            [DllImport("user32.dll", EntryPoint = "EnableMenuItem")]
            internal static extern bool EnableMenuItem(IntPtr hMenu, uint uIDEnableItem, uint uEnable);

            [DllImport("user32.dll", EntryPoint = "GetSystemMenu")]
            internal static extern IntPtr GetSystemMenu(IntPtr hWnd, bool bRevert);
        }
    }
}
