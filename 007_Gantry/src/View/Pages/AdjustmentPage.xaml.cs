/*
 * Turns requests from an AdjustmentPageVm into UI actions for the adjustment page: message
 * dialogs, splash dialogs, ownership of the gantry table dialog, and scrolling the adjustment grid
 * to an item. Whenever DataContext changes, the five handlers are removed from the previous view
 * model and attached to the new one, and lastDataContext remembers which instance holds them.
 * Every dialog is owned by the window hosting the page, found through Window.GetWindow.
 */
using SolveRex.Dialogs;
using Gantry.Properties;
using Gantry.View.Dialogs;
using Gantry.ViewModel;
using Gantry.ViewModel.Pages;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;

namespace Gantry.View.Pages
{
    /// <summary>
    /// ガントリー調整画面
    /// </summary>
    public partial class AdjustmentPage : Page
    {
        /// <summary>
        /// Splashダイアログ
        /// </summary>
        private SplashDialog splashDialog;

        /// <summary>
        /// DataContextイベント用
        /// クラスの破棄を行っていないのは、画面が存在する間に破棄を行うようなコードがないから。
        /// そのためDataContextChanged時は常にイベント解除して、再登録となっている。
        /// 元の設計は、画面にこの処理をさせない設計に見えるので、メソッド追加も可能。
        /// </summary>
        private AdjustmentPageVm lastDataContext;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AdjustmentPage()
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
                // Removing new delegate instances works because delegates compare equal by target
                // and method. Without this, the old view model would still call into this page and
                // keep it referenced.
                this.lastDataContext.ShowMessageDialogEvent -= new EventHandler<ShowMessageArgs>( this.ShowMessageDialog );
                this.lastDataContext.SetAdjustmentDataGridScrollPositionEvent -= new EventHandler<AdjustmentItem>( this.SetAdjustmentDataGridScrollPosition );
                this.lastDataContext.ShowSplashDialogEvent -= new EventHandler<ShowMessageArgs>( this.ShowSplashDialog );
                this.lastDataContext.CloseSplashDialogEvent -= new EventHandler<EventArgs>( this.CloseSplashDialog );
                this.lastDataContext.SetGantryTableDialogOwnerEvent -= new EventHandler<GantryTableDialog>( this.SetGantryTableDialogOwner );
                this.lastDataContext = null;
            }

            // 新しいインスタンスのイベント登録状態
            var vm = DataContext as AdjustmentPageVm;
            // If the new context is not an AdjustmentPageVm, lastDataContext stays null and the
            // page handles no requests until a matching context arrives.
            if ( vm != null )
            {
                vm.ShowMessageDialogEvent += new EventHandler<ShowMessageArgs>( this.ShowMessageDialog );
                vm.SetAdjustmentDataGridScrollPositionEvent += new EventHandler<AdjustmentItem>( this.SetAdjustmentDataGridScrollPosition );
                vm.ShowSplashDialogEvent += new EventHandler<ShowMessageArgs>( this.ShowSplashDialog );
                vm.CloseSplashDialogEvent += new EventHandler<EventArgs>( this.CloseSplashDialog );
                vm.SetGantryTableDialogOwnerEvent += new EventHandler<GantryTableDialog>( this.SetGantryTableDialogOwner );

                // Remembered so the next change detaches exactly these handlers from this
                // instance.
                this.lastDataContext = vm;
            }
        }

        /// <summary>
        /// ガントリーテーブルダイアログのオーナを設定する
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">ダイアログ</param>
        private void SetGantryTableDialogOwner( object sender, GantryTableDialog e )
        {
            // The owner must be a Window, so the page's hosting window is used. GetWindow returns
            // null when the page is not inside a window.
            e.Owner = Window.GetWindow( this );
        }

        /// <summary>
        /// メッセージダイアログ表示
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="args">メッセージダイアログ用引数</param>
        private void ShowMessageDialog( object sender, ShowMessageArgs args )
        {
            string[] buttons;
            // Each message type picks its resource button labels, and an unlisted type gets no
            // buttons.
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
            // The hosting window is passed as owner, and the chosen result is stored in
            // args.Result for the raising view model to read after the raise returns.
            args.Result = SolveRex.MessageDialog.ShowDialogEx( args.Type, args.Message, Window.GetWindow( this ), buttons, SolveRex.MessageDialog.MessageBoxIcon.None );
        }

        /// <summary>
        /// AdjustmentDataGridのスクロールを移動させる
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="item">移動先の調整項目</param>
        private void SetAdjustmentDataGridScrollPosition( object sender, AdjustmentItem item )
        {
            // ScrollIntoView scrolls the grid until the row for item is visible, so the view model
            // can bring an adjustment item on screen without touching the grid.
            AdjustmentDataGrid.ScrollIntoView( item );
        }

        /// <summary>
        /// Splashダイアログ表示
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="args">メッセージダイアログ用引数</param>
        private void ShowSplashDialog( object sender, ShowMessageArgs args )
        {
            // Owned by the hosting window; the field keeps only the latest splash, and that is the
            // one CloseSplashDialog closes.
            this.splashDialog = new SplashDialog( Window.GetWindow( this ) );
            this.splashDialog.Show( args.Message );
        }

        /// <summary>
        /// Splashダイアログ閉じる
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">なし</param>
        private void CloseSplashDialog( object sender, EventArgs e )
        {
            // Closes the stored splash with the result None.
            this.splashDialog.Close( SolveRex.MessageDialog.MessageResults.None );
        }
    }
}
