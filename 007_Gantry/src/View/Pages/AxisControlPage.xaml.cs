/*
 * Shows message dialogs for an AxisControlPageVm on the axis control page. Each DataContext change
 * removes the dialog handler from the previous view model and attaches it to the new one, tracked
 * by lastDataContext. The dialog is owned by the page's hosting window, and its result goes back
 * through the event arguments.
 */
using Gantry.ViewModel;
using Gantry.ViewModel.Pages;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;

namespace Gantry.View.Pages
{
    /// <summary>
    /// 軸制御画面
    /// </summary>
    public partial class AxisControlPage : Page
    {
        /// <summary>
        /// DataContextイベント用
        /// クラスの破棄を行っていないのは、画面が存在する間に破棄を行うようなコードがないから。
        /// そのためDataContextChanged時は常にイベント解除して、再登録となっている。
        /// 元の設計は、画面にこの処理をさせない設計に見えるので、メソッド追加も可能。
        /// </summary>
        private AxisControlPageVm lastDataContext;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AxisControlPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// DataContextに変更があったとき
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">追加引数</param>
        private void Page_DataContextChanged( object sender, DependencyPropertyChangedEventArgs e )
        {
            // 以前のインスタンスのイベント登録状態を解除
            if ( this.lastDataContext != null )
            {
                // A fresh delegate removes the earlier subscription because delegates match by
                // target and method. Without this, the old view model could still open dialogs
                // over this page and keep it referenced.
                this.lastDataContext.ShowMessageDialogEvent -= new EventHandler<ShowMessageArgs>( this.ShowMessageDialog );
                this.lastDataContext = null;
            }

            // 新しいインスタンスのイベント登録状態
            var vm = DataContext as AxisControlPageVm;
            // A context of any other type leaves nothing subscribed and lastDataContext null.
            if ( vm != null )
            {
                vm.ShowMessageDialogEvent += new EventHandler<ShowMessageArgs>( this.ShowMessageDialog );

                // Kept so the next DataContext change can detach the handler from this exact
                // instance.
                this.lastDataContext = vm;
            }
        }

        /// <summary>
        /// メッセージダイアログ表示
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="args">メッセージダイアログ用引数</param>
        private void ShowMessageDialog( object sender, ShowMessageArgs args )
        {
            string[] buttons;
            // The message type picks the button labels in display order; an unlisted type gets an
            // empty array.
            switch ( args.Type )
            {
                case SolveRex.MessageDialog.MessageTypes.YesOrNo:
                    buttons = new string[] {
                        Properties.Resources.MsgDlgYes,
                        Properties.Resources.MsgDlgNo,
                    };
                    break;
                case SolveRex.MessageDialog.MessageTypes.YesNoCancel:
                    buttons = new string[] {
                        Properties.Resources.MsgDlgYes,
                        Properties.Resources.MsgDlgNo,
                        Properties.Resources.MsgDlgCancel,
                    };
                    break;
                case SolveRex.MessageDialog.MessageTypes.OkAndCancel:
                    buttons = new string[] {
                        Properties.Resources.MsgDlgOk,
                        Properties.Resources.MsgDlgCancel,
                    };
                    break;
                case SolveRex.MessageDialog.MessageTypes.OkOnly:
                    buttons = new string[] {
                        Properties.Resources.MsgDlgOk,
                    };
                    break;
                default:
                    buttons = new string[]{ };  // ボタンなし（使用していないが念のため）
                    break;
            }
            // The owner is the hosting window, and args.Result carries the choice back to the view
            // model once the synchronous raise returns.
            args.Result = SolveRex.MessageDialog.ShowDialogEx( args.Type, args.Message, Window.GetWindow( this ), buttons, SolveRex.MessageDialog.MessageBoxIcon.None );
        }
    }
}
