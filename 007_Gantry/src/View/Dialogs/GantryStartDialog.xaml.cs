/*
 * Code-behind that connects a dialog window to its view model, taken from the DataContext once the
 * markup is loaded. The constructor gives the view model the device, switches it to offline file
 * mode when no device was passed, and subscribes to the view model's events so it can ask the
 * window to show a message box or close. On load the device is refreshed only when one exists, and
 * closing the window always calls the view model's Close.
 */
namespace Gantry.View.Dialogs
{
    using System;
    using System.ComponentModel;
    using System.Windows;
    using System.Windows.Controls;
    using SolveRex;
    using Gantry.ViewModel;
    using Gantry.ViewModel.Dialogs;
    
    using Minas6Tools.Common;
    
    /// <summary>
    /// GantryStartDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class GantryStartDialog : Window
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="device"></param>
        public GantryStartDialog(Device device)
        {
            this.InitializeComponent();

            // The view model is looked up only after InitializeComponent has run; if the
            // DataContext is not a GantryStartDialogVm, none of the wiring below happens and the
            // window works without it.
            GantryStartDialogVm viewModel = this.DataContext as GantryStartDialogVm;

            if (viewModel != null)
            {
                // PanaTerm接続中は、PanaTermのデバイスを使用する
                viewModel.PanatermDevice = device;
                // With no device there is nothing to read from, so the view model starts offline
                // with File as its connection type.
                if (device == null)
                {
                    viewModel.IsOnline = false;
                    viewModel.ConnectType = GantryStartDialogVm.ConnectTypes.File;
                }

                viewModel.ShowMessageDialogEvent += this.ShowMessageDialog;
                viewModel.CloseWindowEvent += this.CloseWindow;
                viewModel.View = this;
            }
        }

        #region イベント

        /// <summary>
        /// メッセージダイアログ表示イベント.
        /// </summary>
        /// <param name="sender">イベント発行元.</param>
        /// <param name="args">データ.</param>
        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            string[] buttons;

            // Each message type picks its localized button captions in display order; None and any
            // unknown type show a dialog with no buttons.
            switch (args.Type)
            {
                case MessageDialog.MessageTypes.YesNo:
                    buttons = new string[2] 
                    {
                        Properties.Resources.MsgDlgYes,
                        Properties.Resources.MsgDlgNo
                    };
                    break;

                case MessageDialog.MessageTypes.YesNoCancel:
                    buttons = new string[3] 
                    {
                        Properties.Resources.MsgDlgYes,
                        Properties.Resources.MsgDlgNo,
                        Properties.Resources.MsgDlgCancel
                    };
                    break;

                case MessageDialog.MessageTypes.AcceptCancel:
                    buttons = new string[2] 
                    {
                        Properties.Resources.MsgDlgOk, 
                        Properties.Resources.MsgDlgCancel
                    };
                    break;

                case MessageDialog.MessageTypes.OkDialog:
                    buttons = new string[1] 
                    {
                     Properties.Resources.MsgDlgOk
                    };
                    break;

                case MessageDialog.MessageTypes.None:
                default:
                    buttons = new string[0];
                    break;
            }

            // The result is written back into the event args, so the view model that raised the
            // event can read the user's choice once the call returns.
            args.Result = MessageDialog.ShowDialogEx(
                args.Type,
                args.Message,
                this,
                buttons,
                MessageDialog.MessageBoxIcon.None);
        }

        private void CloseWindow(object sender, EventArgs e)
        {
            this.Close();
        }

        #endregion

        private void Window_Closing(object sender, CancelEventArgs e)
        {
            GantryStartDialogVm viewModel = this.DataContext as GantryStartDialogVm;

            if (viewModel != null)
            {
                viewModel.Close();
            }
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            GantryStartDialogVm viewModel = this.DataContext as GantryStartDialogVm;

            // UpdateDevice runs only when a device was passed to the constructor, which matches
            // the offline setup chosen there for a null device.
            if (viewModel != null && viewModel.PanatermDevice != null)
            {
                 viewModel.UpdateDevice();
            }
        }
    }
}
