/*
 * Page whose only code-behind job is showing message boxes on behalf of its
 * LaserInterferometerPageVm. Page_DataContextChanged moves the ShowMessageDialogEvent subscription
 * from the previous view model to the new one, using lastDataContext to remember which instance
 * holds the handler. ShowMessageDialog maps the requested message type to localized button labels
 * and opens the box parented to the window hosting the page. It stores the answer in the event
 * arguments for the view model to read.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using SolveRex;
using Gantry.ViewModel;
using Gantry.ViewModel.Pages;

namespace Gantry.View.Pages
{
    /// <summary>
    /// LaserInterferometerPage.xaml の相互作用ロジック
    /// </summary>
    public partial class LaserInterferometerPage : Page
    {
        //=============================================================================================
        // Public Member
        //=============================================================================================
        public LaserInterferometerPage()
        {
            // No events are subscribed here; wiring waits for DataContextChanged, so a view model
            // that is set or replaced at any time gets connected.
            InitializeComponent();
        }

        //=============================================================================================
        // Private Methods
        //=============================================================================================
        /// <summary>
        /// メッセージ ダイアログ 表示
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void ShowMessageDialog(object sender, ShowMessageArgs args)
        {
            string[] buttonLabels;

            // None and unlisted types give an empty label array; the other types give one to three
            // labels.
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

            // A Page is not a Window, so the owner comes from Window.GetWindow, which finds the
            // window that contains the page.
            args.Result = MessageDialog.ShowDialogEx(
                type: args.Type,
                msg: args.Message,
                parent: Window.GetWindow(this),
                buttonLabels: buttonLabels,
                icon: MessageDialog.MessageBoxIcon.None);
        }

        //=============================================================================================
        // Event Handler
        //=============================================================================================
        /// <summary>
        /// データコンテキスト変更 PAGE
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // データ コンテキスト (古い方）のイベント ハンドラ 解除
            if (lastDataContext != null)
            {
                // Unsubscribing the old view model stops it from raising dialogs on this page
                // after it is replaced. It also prevents a later switch back to it from adding a
                // second handler.
                lastDataContext.ShowMessageDialogEvent -= ShowMessageDialog;
                lastDataContext = null;
            }
            // データ コンテキスト(新しい方）のイベント ハンドラ 設定
            LaserInterferometerPageVm dataContext = (DataContext as LaserInterferometerPageVm);
            // Any context that is not a LaserInterferometerPageVm leaves lastDataContext null, so
            // the next change has nothing to detach.
            if (dataContext != null)
            {
                dataContext.ShowMessageDialogEvent += ShowMessageDialog;
                // Recorded so the next change can detach from exactly this instance, since by then
                // DataContext already holds the replacement.
                lastDataContext = dataContext;
            }
        }

        //=============================================================================================
        // Private Member Valiable
        //=============================================================================================
        private LaserInterferometerPageVm lastDataContext;     // 最後に更新したデータコンテキストのポインタ
    }
}
