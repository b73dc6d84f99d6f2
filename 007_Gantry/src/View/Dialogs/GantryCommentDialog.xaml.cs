/*
 * Binds this dialog window to its GantryCommentDialogVm through two events. The view model raises
 * CloseWindowEvent to close the window and ShowMessageDialogEvent to ask for a message box. The
 * constructor subscribes once, right after InitializeComponent, so only a view model already in
 * DataContext at that point is hooked up. ShowMessageDialog turns the requested message type into
 * localized button labels, shows the box parented to this window, and writes the answer back into
 * the event arguments.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using SolveRex;
using Gantry.ViewModel;
using Gantry.ViewModel.Dialogs;

namespace Gantry.View.Dialogs
{
    /// <summary>
    /// GantryCommentDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class GantryCommentDialog : Window
    {
        //=============================================================================================
        // Public Member
        //=============================================================================================
        public GantryCommentDialog()
        {
            InitializeComponent();

            // A DataContext of any other type, or none, leaves both events unsubscribed, and the
            // window then runs without view-model callbacks.
            GantryCommentDialogVm dataContext = this.DataContext as GantryCommentDialogVm;
            if (dataContext != null)
            {
                dataContext.CloseWindowEvent += CloseWindow;
                dataContext.ShowMessageDialogEvent += ShowMessageDialog;
            }
        }

        //=============================================================================================
        // Private Methods
        //=============================================================================================
        /// <summary>
        /// 委譲　ウィンドウ閉じる
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CloseWindow(object sender, EventArgs e)
        {
            // Lets the view model end the dialog by raising CloseWindowEvent; the sender and
            // arguments are not used.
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

            // The number of labels follows the type: YesNo gives two, YesNoCancel three, OkCancel
            // two and Information one, while None and any unlisted value fall through to an empty
            // array.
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

            // The result is stored in the same args instance the view model raised, and event
            // handlers run synchronously, so the raiser can read args.Result as soon as the raise
            // returns.
            args.Result = MessageDialog.ShowDialogEx(
                type: args.Type,
                msg: args.Message,
                parent: this,
                buttonLabels: buttonLabels,
                icon: MessageDialog.MessageBoxIcon.None);
        }
    }
}
