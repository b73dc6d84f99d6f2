/*
 * Hosts the gantry window and links the GantryWindowVm found in DataContext to the view through
 * the events it raises for closing, message dialogs, splash dialogs and comment-dialog ownership.
 * The constructor subscribes those handlers and hands the chosen function and axes to the view
 * model. Once the window has loaded, the stored connection type decides whether it refreshes
 * buttons or loads a file, and a failed load closes the window. Closing is checked only for online
 * connections while needCloseCheck is set: it is refused during homing, adjustment or servo-on,
 * and otherwise left to the view model.
 */
using SolveRex.Dialogs;
using Gantry.View.Dialogs;
using Gantry.ViewModel;
using Gantry.ViewModel.Dialogs;
using Gantry.ViewModel.Pages;
using Minas6Tools.Common;
using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows;

namespace Gantry.View
{
    /// <summary>
    /// ガントリー制御ウィンドウ
    /// </summary>
    public partial class GantryWindow : Window
    {
        /// <summary>
        /// Splashダイアログ
        /// </summary>
        private SplashDialog splashDialog;

        /// <summary>
        /// 閉じるときのチェックフラグ
        /// </summary>
        private bool needCloseCheck;

        /// <summary>
        /// 選択された接続方法
        /// </summary>
        private GantryStartDialogVm.ConnectTypes connectType;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="connectType">選択された接続方法</param>
        /// <param name="selectedFunction">選択された機能</param>
        /// <param name="axis1">軸１（ファイル読み込み時は設定されない）</param>
        /// <param name="axis2">軸２（ファイル読み込み時は設定されない）</param>
        public GantryWindow( GantryStartDialogVm.ConnectTypes connectType, GantryFunctionSelectDialogVm.FunctionTypes selectedFunction, Device axis1, Device axis2 )
        {
            // DataContext is read right after InitializeComponent, so the view model must already
            // be set by the XAML. If it is not a GantryWindowVm, no handlers are attached, Loaded
            // is not hooked and connectType keeps its default.
            InitializeComponent();

            var vm = DataContext as GantryWindowVm;
            if ( vm != null )
            {
                vm.CloseWindowEvent += new EventHandler<bool>( this.CloseWindow );
                vm.ShowMessageDialogEvent += new EventHandler<ShowMessageArgs>( this.ShowMessageDialog );
                vm.ShowSplashDialogEvent += new EventHandler<ShowMessageArgs>( this.ShowSplashDialog );
                vm.CloseSplashDialogEvent += new EventHandler<EventArgs>( this.CloseSplashDialog );
                vm.SetGantryCommentDialogOwnerEvent += new EventHandler<GantryCommentDialog>( this.SetGantryCommentDialogOwner );

                // Besides the events, the view model gets a direct reference to this window.
                vm.View = this;

                vm.SelectedFunction = selectedFunction;

                // A null axis leaves the view model's current Axis1 or Axis2 unchanged; the
                // parameter notes say file loading passes none.
                if ( axis1 != null )
                {
                    vm.Axis1 = axis1;
                }
                if ( axis2 != null )
                {
                    vm.Axis2 = axis2;
                }

                // The connection type is only stored here. LoadedWindow copies it into the view
                // model, so no load work starts before the window has loaded.
                this.connectType = connectType;
                Loaded += new RoutedEventHandler( this.LoadedWindow );
            }
            // Set on every construction, so closing is checked until CloseWindow is called with
            // false.
            this.needCloseCheck = true;
        }

        /// <summary>
        /// ウィンドウを閉じる
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="needCheck">閉じるときのチェックを行うか</param>
        private void CloseWindow( object sender, bool needCheck )
        {
            // The flag is stored before Close so Window_Closing can see it; a close requested with
            // false returns before any state check.
            this.needCloseCheck = needCheck;
            this.Close();
        }

        /// <summary>
        /// ウィンドウの読み込み完了時処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント引数</param>
        private async void LoadedWindow( object sender, EventArgs e )
        {
            GantryWindowVm vm = DataContext as GantryWindowVm;
            if ( vm != null )
            {
                // Online only refreshes button states, while File and Default await a load and
                // close the window when it returns false. Those closes skip the state checks
                // because Window_Closing returns early for non-online connections.
                vm.ConnectType = connectType;
                switch ( vm.ConnectType )
                {
                    case GantryStartDialogVm.ConnectTypes.Online:
                        vm.UpdateButtonEnabled();
                        break;

                    case GantryStartDialogVm.ConnectTypes.File:
                        if ( !await vm.CallLoadFile() )
                        {
                            Close();
                        }
                        break;

                    case GantryStartDialogVm.ConnectTypes.Default:
                        if ( !await vm.LoadDefaultFile() )
                        {
                            Close();
                        }
                        break;

                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// ガントリーコメントダイアログのオーナを設定する
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">ダイアログ</param>
        private void SetGantryCommentDialogOwner( object sender, GantryCommentDialog e )
        {
            e.Owner = this;
        }

        /// <summary>
        /// メッセージダイアログ表示
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="args">メッセージダイアログ用引数</param>
        private void ShowMessageDialog( object sender, ShowMessageArgs args )
        {
            string[] buttons;
            // Each message type selects its resource button labels in display order; a type not
            // listed gets an empty array.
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
            // The choice is written back into args.Result. Event handlers run synchronously, so
            // the view model that raised the event can read it as soon as the raise returns.
            args.Result = SolveRex.MessageDialog.ShowDialogEx( args.Type, args.Message, this, buttons, SolveRex.MessageDialog.MessageBoxIcon.None );
        }

        /// <summary>
        /// Splashダイアログ表示
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="args">メッセージダイアログ用引数</param>
        private void ShowSplashDialog( object sender, ShowMessageArgs args )
        {
            // Each call replaces the stored reference, so CloseSplashDialog closes only the splash
            // shown most recently, which is owned by this window.
            this.splashDialog = new SplashDialog( this );
            this.splashDialog.Show( args.Message );
        }

        /// <summary>
        /// Splashダイアログ閉じる
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">なし</param>
        private void CloseSplashDialog( object sender, EventArgs e )
        {
            this.splashDialog.Close( SolveRex.MessageDialog.MessageResults.None );
        }

        /// <summary>
        /// 「閉じる」イベント用
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">「閉じる」イベント用引数</param>
        private async void Window_Closing( object sender, System.ComponentModel.CancelEventArgs e )
        {
            // Checks run in order: connection type, the needCloseCheck flag, then homing,
            // adjustment and servo-on. Each blocking state shows an OK-only message and cancels
            // the close.
            var vm = this.DataContext as GantryWindowVm;
            if ( vm != null )
            {
                // 通信方法が「ダイアログで設定」以外ならここで抜ける（ガントリーコメントリセット画面の場合）
                if ( vm.ConnectType != GantryStartDialogVm.ConnectTypes.Online )
                {
                    return;
                }

                // チェックを行わないならここで抜ける
                if ( !needCloseCheck )
                {
                    return;
                }

                // 状態チェック
                if ( vm.OnHomingOperation )
                {   // 原点復帰運転中は閉じられない
                    vm.ShowMessageDialog( Properties.Resources.MsgErrorCloseOnHomingOperation, SolveRex.MessageDialog.MessageTypes.OkOnly );
                    e.Cancel = true;
                    return;
                }
                if ( vm.OnAdjustment )
                {   // 調整運転中は閉じられない
                    vm.ShowMessageDialog( Properties.Resources.MsgErrorCloseOnAdjustment, SolveRex.MessageDialog.MessageTypes.OkOnly );
                    e.Cancel = true;
                    return;
                }
                if ( vm.IsServoOn )
                {   // サーボオン中は閉じられない
                    vm.ShowMessageDialog( Properties.Resources.MsgErrorCloseOnAxisControl, SolveRex.MessageDialog.MessageTypes.OkOnly );
                    e.Cancel = true;
                    return;
                }

                if ( vm.SelectedFunction == GantryFunctionSelectDialogVm.FunctionTypes.Torque )
                {   // 調整機能選択
                    // Cancel must be set before the await, because the async void handler returns
                    // to WPF at its first await and a later assignment would not stop the close.
                    // The window stays open, and whether it closes is left to CheckClose.
                    e.Cancel = true;
                    await vm.CheckClose();
                }
                else if ( vm.SelectedFunction == GantryFunctionSelectDialogVm.FunctionTypes.Position )
                {   // ポジション機能選択
                    // Same pattern for the position function; any other function sets no Cancel,
                    // so the window closes.
                    e.Cancel = true;
                    await vm.CheckGantryClose();
                }
            }
        }
    }
}
