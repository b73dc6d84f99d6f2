/*
 * Code-behind for a fixed-size 820 by 600 save dialog that turns its view model's events into
 * window actions: closing itself, and opening and closing a splash screen over itself. The view
 * model is read from DataContext right after InitializeComponent, so these handlers are attached
 * only if the XAML has already set a SaveMASDataDialogVm there. ShowMessageDialog maps a message
 * type to localized button labels and passes the user's choice back through the event args.
 */
using SolveRex;
using SolveRex.Dialogs;
using SolveRex.ViewModel;
using MotorAutoSetup.Model;
using MotorAutoSetup.ViewModel.Dialogs;
using MotorAutoSetup.ViewModel;
using System;
using System.Windows;

namespace MotorAutoSetup.View.Dialogs
{
    public partial class SaveMASDataDialog : Window
    {
        /// <summary>
        /// Set by ShowSplashDialog and read by CloseSplashDialog, so a close request relies on an
        /// earlier show request.
        /// </summary>
        private SplashDialog splashDialog;

        public SaveMASDataDialog()
        {
            InitializeComponent();

            ResizeMode = ResizeMode.NoResize;

            Width = 820.0;
            Height = 600.0;

            var vm = this.DataContext as SaveMASDataDialogVm;
            if (vm != null)
            {
                vm.CloseWindowEvent += CloseWindow;
                vm.ShowSplashDialogEvent += ShowSplashDialog;
                vm.CloseSplashDialogEvent += CloseSplashDialog;
            }
        }

        private void CloseWindow(object sender, EventArgs e)
        {
            this.Close();
        }

        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            string[] labels;

            // Button labels follow the message type; Ok and any type not listed pass an empty
            // label array to ShowDialogEx.
            switch (args.Type)
            {
                case MessageDialog.MessageTypes.YesNo:
                    labels = new[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo };
                    break;

                case MessageDialog.MessageTypes.YesNoCancel:
                    labels = new[] { Properties.Resources.MsgDlgYes, Properties.Resources.MsgDlgNo, Properties.Resources.MsgDlgCancel };
                    break;

                case MessageDialog.MessageTypes.OkCancel:
                    labels = new[] { Properties.Resources.MsgDlgOk, Properties.Resources.MsgDlgCancel };
                    break;

                case MessageDialog.MessageTypes.Alert:
                    labels = new[] { Properties.Resources.MsgDlgOk };
                    break;
            
                case MessageDialog.MessageTypes.Ok:
                default:
                    labels = new string[] { };
                    break;
            }

            // The result is stored in the args so that the code that raised the event can read the
            // choice once the handler returns.
            args.Result = MessageDialog.ShowDialogEx(args.Type, args.Message, this, labels);
        }

        #region SplashDialog
        private void ShowSplashDialog(object sender, ShowMessageArgs args)
        {
            // Each show request creates a new splash owned by this window and replaces the stored
            // reference.
            splashDialog = new SplashDialog(this);
            splashDialog.Show(args.Message);
        }

        private void CloseSplashDialog(object sender, EventArgs args)
        {
            splashDialog.Close();
        }
        #endregion

    }
}
