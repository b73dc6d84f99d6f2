/*
 * Sets the column edit window to a fixed 600 by 600 size with resizing turned off. If the
 * DataContext is an EditMASDataColumnDialogVm, the window subscribes to that view model's close
 * and message requests. For a message request, ShowMessageDialog picks localized button captions
 * from the message type and shows a MessageDialog owned by this window. It then writes the user's
 * choice into args.Result, so the view model that raised the event can read the answer from the
 * same args object.
 */
using System;
using System.Windows;
using SolveRex;
using System.Diagnostics.CodeAnalysis;
using MotorAutoSetup.Properties;
using MotorAutoSetup.ViewModel;
using MotorAutoSetup.ViewModel.Dialogs;

namespace MotorAutoSetup.View.Dialogs
{
    /// <summary>
    /// EditMASDataColumnDialog.xaml の相互作用ロジック
    /// </summary>
    [SuppressMessage("ReSharper", "Mvvm.ViewModelNotAssigned")]
    public partial class EditMASDataColumnDialog : Window
    {
        public EditMASDataColumnDialog()
        {
            // The subscriptions below read DataContext straight after InitializeComponent, so they
            // take effect only when the XAML has already set an EditMASDataColumnDialogVm there; a
            // DataContext assigned later is not hooked up.
            InitializeComponent();

            // 表示位置Manual指定
            SizeToContent = SizeToContent.Manual;

            // 初期化時の横幅/高さを設定
            this.Width = 600;

            this.Height = 600;

            // ウィンドウサイズ変更不可
            ResizeMode = ResizeMode.NoResize;

            // ViewModelのイベント設定
            if (DataContext is EditMASDataColumnDialogVm vm)
            {
                // ダイアログの Close 要求
                vm.CloseWindowEvent += CloseWindow;

                // メッセージダイアログ出力 要求
                vm.ShowMessageDialogEvent += ShowMessageDialog;
            }
        }

        /// <summary>
        /// ダイアログ Close
        /// </summary>
        private void CloseWindow(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        ///  メッセージダイアログ　出力
        /// </summary>
        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            // Starts empty so that Normal and any type not listed below reach ShowDialogEx with no
            // button captions.
            var buttons = new string[] { };

            switch (args.Type)
            {
                case MessageDialog.MessageTypes.Question:
                    // YES/NOボタン付
                    buttons = new String[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo };
                    break;

                case MessageDialog.MessageTypes.SelectYesNoCancel:
                    // YES/NO/Cancelボタン付
                    buttons = new string[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo, Properties.Resources.MsgDlgCancel };
                    break;

                case MessageDialog.MessageTypes.OKCancel:
                    // OK/Cancelボタン付
                    buttons = new string[] { Properties.Resources.MsgDlgOk, Properties.Resources.MsgDlgCancel };
                    break;

                case MessageDialog.MessageTypes.Information:
                    // OKボタン付
                    buttons = new string[] { Properties.Resources.MsgDlgOk };
                    break;

                // それ以外描画しない
                case MessageDialog.MessageTypes.Normal:
                default:
                    break;
            }

            // The window passes itself as owner, and the return value goes into args.Result rather
            // than being returned, because event handlers return void and the raiser reads the
            // result from args.
            args.Result = MessageDialog.ShowDialogEx(
                args.Type,
                args.Message,
                this,
                buttons,
                MessageDialog.MessageBoxIcon.None);
        }
    }
}
