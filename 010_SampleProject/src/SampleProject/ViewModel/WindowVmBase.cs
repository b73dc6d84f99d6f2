/*
 * Hosts one page view model at a time for a window, and opens, tracks and closes child dialog
 * windows for it. It also drives a splash overlay and message boxes. NavigatePage swaps pages: it
 * runs the cancelable before-navigation hook, then unregisters the old page, gives the new page
 * (and any graph or monitor view models it embeds) delegates back into this window, and raises
 * completion. Dialogs live in childWindows, which allows one window per dialog view model type. A
 * dialog's callbacks route through its own window's view model, while closing comes back here. The
 * two compare dialogs hand their combo box selections back through tuple fields on close and get
 * them again on the next open.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using ConetCommon;
using SolveRex;
using SolveRex.TitleBar;
using Microsoft.Win32;
using SampleProject.Model.Logs;
using SampleProject.View;
using SampleProject.ViewModel.A7PostAutoTuning;
using SampleProject.ViewModel.A7StandardTuning;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.LoadFluctuationSuppression;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.WaveGraphic;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel
{
    /// <summary>
    /// ウィンドウのViewModel
    /// ※各画面によってウィンドウのサイズが異なるのでレイアウト切替を行う
    /// </summary>
    public class WindowVmBase : ViewModelBase
    {
        // ダイアログウィンドウを保持するリスト
        private readonly List<DialogWindow> childWindows = new List<DialogWindow>();
        #region Field

        // ページViewModelを保持する変数
        private PageVmBase currentPageVm;

        // スプラッシュメッセージを保持する変数
        private string splashMessage;

        // スプラッシュキャンセルアクションを保持する変数
        private Action splashCancelAction;

        // スプラッシュ表示状態を保持する変数
        private bool splashVisiblity;

        // OWNERウィンドウ
        private Window ownerWindow;

        // ハンバーガーメニューを保持するObservableCollectionを保持する変数
        private ObservableCollection<Control> menuItems;
        /// <summary>
        /// Starts with an empty hamburger menu collection, so MenuItems is never null unless a
        /// caller assigns null.
        /// </summary>
        public WindowVmBase()
        {
            // ShowWindowVm is set to each new instance, so the window view model created last
            // becomes the command target until ShowDialogWindow sets it back after a dialog closes.
            this.menuItems = new ObservableCollection<Control>();
            ViewCommand.ShowWindowVm = this;
        }

        #endregion
        #region Event

        // ページ遷移後に呼び出すイベントを保持するイベント
        private event EventHandler PageNavigateCompleted;

        // ページ遷移前に呼び出すイベントを保持するイベント
        private event CancelEventHandler PageNavigating;

        // ページ遷移後に呼び出すイベントを保持するイベント
        private event EventHandler PageNavigated;

        // ダイアログ表示前に呼び出すイベントを保持するイベント
        private event EventHandler DialogShowing;
        #endregion
        #region Property

        /// <summary>
        /// PageVmBaseプロパティ
        /// </summary>
        public PageVmBase CurrentPageVm
        {
            get { return this.currentPageVm; }
            set
            {
                // Change notification is raised only when the reference differs, so assigning the
                // page that is already current does not re-raise PropertyChanged.
                if (this.currentPageVm != value)
                {
                    this.currentPageVm = value;
                    this.OnPropertyChanged(() => this.CurrentPageVm);
                }
            }
        }

        /// <summary>
        /// スプラッシュメッセージプロパティ
        /// </summary>
        public string SplashMessage
        {
            get { return this.splashMessage; }
            set
            {
                // Unlike CurrentPageVm, the splash properties notify on every assignment, even
                // when the value is unchanged.
                this.splashMessage = value;
                this.OnPropertyChanged(() => this.SplashMessage);
            }
        }

        /// <summary>
        /// スプラッシュキャンセルアクションプロパティ
        /// </summary>
        public Action SplashCancelAction
        {
            get { return this.splashCancelAction; }
            set
            {
                this.splashCancelAction = value;
                this.OnPropertyChanged(() => this.SplashCancelAction);
            }
        }

        /// <summary>
        /// スプラッシュ表示状態プロパティ
        /// </summary>
        public bool SplashVisiblity
        {
            get { return this.splashVisiblity; }
            set
            {
                this.splashVisiblity = value;
                this.OnPropertyChanged(() => this.SplashVisiblity);
            }
        }
        /// <summary>
        /// OWNERウィンドウプロパティ
        /// </summary>
        public Window OwnerWindow
        {
            get { return ownerWindow; }
            set
            {
                // No change notification is raised. The value must be set before ShowDialogWindow,
                // because each new dialog takes it as its Owner, and CloseWindowDialog reactivates
                // that owner.
                ownerWindow = value;
            }
        }

        /// <summary>
        /// Holds the combo box state that ParameterCompareDialogVm had when it was last closed
        /// through CloseWindowDialog, and is copied into the next instance of that dialog. Until
        /// the first close it is the default tuple, with all four strings null.
        /// </summary>
        private (string FilePath, string MotorComment, string AvgFilePathColor, string AvgFilePathColorFFTD) parameterCompareDialogVmComboItems;
        /// <summary>
        /// Read-only view of the saved compare dialog state; only CloseWindowDialog writes the
        /// backing field.
        /// </summary>
        public (string FilePath, string MotorComment, string AvgFilePathColor, string AvgFilePathColorFFTD) BackupComboItems { get
            {
                return this.parameterCompareDialogVmComboItems;
            }}
        /// <summary>
        /// Same save-and-restore role as the tuple above, but for ParameterCompareFFTDialogVm, kept
        /// separately so the two dialogs never overwrite each other's selections.
        /// </summary>
        private (string FilePath, string MotorComment, string AvgFilePathColor, string AvgFilePathColorFFTD) parameterCompareDialogVmComboItemsFFTD;
        public (string FilePath, string MotorComment, string AvgFilePathColor, string AvgFilePathColorFFTD) BackupComboItemsFFTD
        {
            get
            {
                return this.parameterCompareDialogVmComboItemsFFTD;
            }
        }

        /// <summary>
        /// ハンバーガーメニューを保持するObservableCollectionプロパティのセッター/ゲッター
        /// </summary>
        public ObservableCollection<Control> MenuItems
        {
            get
            {
                return this.menuItems;
            }
            set
            {
                this.menuItems = value;
                this.OnPropertyChanged(() => this.MenuItems);
            }
        }
        #endregion

        #region Method

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public virtual void Shown()
        {
        }

        /// <summary>
        /// ユーザが閉じるボタンを押下後に呼び出すメソッド
        /// </summary>
        /// <param name="e"></param>
        public virtual void Closing(CancelEventArgs e)
        {
        }

        /// <summary>
        /// スプラッシュ表示メソッド
        /// </summary>
        /// <param name="message">メッセージ</param>
        /// <param name="cancelAction">キャンセル時に実行するAction</param>
        public virtual void ShowSplash(string message, Action cancelAction = null)
        {
            // Message and cancel action are assigned before visibility turns on, so the view
            // already has the content when the overlay appears. An omitted cancelAction clears any
            // action left over from an earlier splash.
            this.SplashMessage = message;
            this.SplashCancelAction = cancelAction;
            this.SplashVisiblity = true;
        }

        /// <summary>
        /// スプラッシュ消去メソッド
        /// </summary>
        public virtual void CloseSplash()
        {
            // Only hides the overlay; the message and cancel action remain until the next
            // ShowSplash replaces them.
            this.SplashVisiblity = false;
        }

        /// <summary>
        /// スプラッシュメッセージ変更メソッド
        /// </summary>
        /// <param name="message">メッセージ</param>
        public virtual void SplashMessageChange(string message)
        {
            this.SplashMessage = message;
        }

        /// <summary>
        /// MessageDialog表示メソッド
        /// </summary>
        /// <param name="message">メッセージ</param>
        /// <param name="type">メッセージダイアログの種類</param>
        /// <returns>ダイアログの結果</returns>
        public virtual MessageBoxResult MessageDialogShow(string message, MessageTypes type = MessageTypes.Information)
        {
            // The owner is the application's main window, not OwnerWindow, so message boxes sit
            // over the main window even when opened from a dialog.
            return MessageDialog.ShowDialog(type, message, Application.Current.MainWindow);
        }
        /// <summary>
        /// ダイアログウィンドウを表示する
        /// </summary>
        /// <param name="dwVm">表示するダイアログのViewModel</param>
        public virtual object ShowDialogWindow(DialogVmBase dwVm)
        {
            // A plain object is what callers get back when the dialog is already open or is
            // modeless; only a modal dialog replaces it with its ResultValue.
            object returnValue = new object();

            // ダイアログを作成済みなら何もしない
            var dlgWindow = this.childWindows.Find(x =>
            {
                // Dialogs are matched by the exact runtime type of their view model, so only one
                // window per dialog type can exist. Every window in childWindows is created below,
                // and its DataContext is assumed to be a DialogWindowVm.
                return ((DialogWindowVm)x.DataContext).DialogPageVm.GetType() == dwVm.GetType();
            });
            if (dlgWindow != null)
            {
                // When that type is already open, the existing window is brought to the front, and
                // the new dwVm is neither shown nor wired.
                dlgWindow.Activate();
                return returnValue;
            }

            if (dwVm is ParameterCompareDialogVm compareDialogVm)
            {
                // Restores the selections saved when the previous compare dialog of this kind was
                // closed.
                compareDialogVm.BackupComboItems = this.parameterCompareDialogVmComboItems;
            }
            if (dwVm is ParameterCompareFFTDialogVm fftCompareDialogVm)
            {
                fftCompareDialogVm.BackupComboItems = this.parameterCompareDialogVmComboItemsFFTD;
            }
            // ウィンドウ生成
            DialogWindow dialogWindow;
            // This is an exact type comparison, so only AutoAdjustmentA7DialogVm itself gets the
            // minimize, maximize and close buttons; any other type gets minimize only.
            if (dwVm.GetType() == typeof(AutoAdjustmentA7DialogVm))
            {
                dialogWindow = new DialogWindow(dwVm, ButtonVisibility.Minimize | ButtonVisibility.Maximize | ButtonVisibility.Close)
                {
                    Owner = OwnerWindow
                };
            }
            else
            {
                // 最小化ボタンのみ表示する
                dialogWindow = new DialogWindow(dwVm, ButtonVisibility.Minimize)
                {
                    Owner = OwnerWindow
                };
            }

            // 子画面リストに登録
            this.childWindows.Add(dialogWindow);

            // DialogViewModelにイベントを紐づける
            this.RegisterDialogEvents(dwVm, (DialogWindowVm)dialogWindow.DataContext);

            // Ties closing to this instance, so CloseWindowDialog removes the window from this
            // instance's childWindows list rather than from the dialog window's own list.
            dwVm.CloseDialogWindow = this.CloseWindowDialog;

            // Dispatcher.Invoke runs the delegate synchronously on the window's dispatcher at
            // Loaded priority, so returnValue is final by the time this method returns.
            dialogWindow.Dispatcher.Invoke(() =>
            {
                // A modeless dialog returns at once with the placeholder object. A modal one
                // blocks in ShowDialog until it is closed.
                if (dwVm.IsModeless == true)
                {
                    // モードレスで表示
                    dialogWindow.Closed += (s, e) => ViewCommand.ShowWindowVm = this;
                    // Each WindowVmBase construction repoints ViewCommand.ShowWindowVm, so this
                    // handler sets it back to this window once the modeless dialog closes.
                    dialogWindow.Show();
                }
                else
                {
                    // モーダルで表示
                    dialogWindow.ShowDialog();
                    // Read after ShowDialog returns, so it holds whatever the dialog set as
                    // ResultValue before closing.
                    returnValue = ((DialogVmBase)((DialogWindowVm)dialogWindow.DataContext).DialogPageVm).ResultValue;
                    this.UnRegisterPageEvents(dwVm);
                    ViewCommand.ShowWindowVm = this;
                }
            }, System.Windows.Threading.DispatcherPriority.Loaded);

            return returnValue;
        }
        /// <summary>
        /// ウィンドウを閉じる
        /// </summary>
        /// <param name="dwVm">閉じるダイアログのViewModel</param>
        public void CloseWindowDialog(DialogVmBase dwVm)
        {
            // 子画面リストから対象を探す
            DialogWindow dlgWindow = this.childWindows.Find(x =>
            {
                // Uses the same type-based match as ShowDialogWindow, so a different instance of
                // the same dialog type closes the window that is open.
                return ((DialogWindowVm)x.DataContext).DialogPageVm.GetType() == dwVm.GetType();
            });

            // 子画面がリストにない場合は何もしない
            if (dlgWindow != null)
            {
                // The dialog's current combo box state is saved before the window closes, so the
                // next ShowDialogWindow for this type can restore it.
                if (dwVm is ParameterCompareDialogVm compareDialogVm) // ParameterCompareDialogVmの場合、ComboBoxの一覧をメインViewへ渡す
                {
                    this.parameterCompareDialogVmComboItems = compareDialogVm.BackupComboItems;
                }
                if (dwVm is ParameterCompareFFTDialogVm fftCompareDialogVm) // ParameterCompareFFTDialogVmの場合、ComboBoxの一覧をメインViewへ渡す
                {
                    this.parameterCompareDialogVmComboItemsFFTD = fftCompareDialogVm.BackupComboItems;
                }

                // 親画面をActiveにするため控えておく
                var movingActive = dlgWindow.Owner;

                // ウィンドウを閉じる
                dlgWindow?.Close();

                // 子画面リストから除外する
                this.childWindows.Remove(dlgWindow);

                // The owner was captured before Close, and is activated only if the dialog had
                // one, so focus returns to the opener.
                if (movingActive != null)
                {
                    // 親Windowが設定されている場合のみ実行する
                    movingActive.Activate();
                }
            }

            // Runs even when no matching window was found.
            this.UnRegisterPageEvents(dwVm);
        }

        /// <summary>
        /// ダイアログを表示する
        /// </summary>
        /// <param name="defaultPath">初期表示パス</param>
        /// <param name="filter">ファイルフィルタ</param>
        /// <returns>選択したファイルのパス</returns>
        public virtual string GetOpenFilePath(string defaultPath, string filter)
        {
            // 指定パスの存在確認
            if (defaultPath.Trim() != string.Empty && !Directory.Exists(defaultPath))
            {
                // A non-blank path that is not an existing directory returns an empty string
                // without showing the dialog. defaultPath must not be null, because Trim is called
                // on it. An empty return means nothing was chosen.
                return string.Empty;
            }

            OpenFileDialog openFileDialog = new OpenFileDialog();

            // 初期表示ディレクトリ
            if (defaultPath != string.Empty)
            {
                // For an empty path, InitialDirectory is left at the dialog's default.
                openFileDialog.InitialDirectory = defaultPath;
            }

            // ファイルフィルタ
            openFileDialog.Filter = filter;

            // Cancelling makes ShowDialog return false, which gives an empty string; otherwise the
            // selected full path is returned.
            if (openFileDialog.ShowDialog() == false)
            {
                return string.Empty;
            }

            return openFileDialog.FileName;
        }

        /// <summary>
        /// ウィンドウが存在するか判定する
        /// </summary>
        /// <param name="dwVm">判定するダイアログのViewModel</param>
        public bool ExistsDialogWindow(DialogVmBase dwVm)
        {
            // 子画面リストから対象を探す
            DialogWindow dlgWindow = this.childWindows.Find(x =>
            {
                return ((DialogWindowVm)x.DataContext).DialogPageVm.GetType() == dwVm.GetType();
            });

            // True when a window whose view model has the same runtime type as dwVm is open.
            return dlgWindow == null ? false : true;
        }

        /// <summary>
        /// メインフレームを表示する
        /// </summary>
        /// <param name="pageVm">フレームに表示するViewModel</param>
        protected void NavigatePage(PageVmBase pageVm)
        {
            // Order of steps: a cancelable before-navigation hook, then the after-navigation hook
            // and unregistering the old page, then wiring the new page, and finally the switch and
            // the completion event. The after-navigation hook fires before CurrentPageVm changes.
            P7Log.Print(P7LogTypes.Normal, "NavigatePage開始");

            // 最初はnullのためチェックしない
            if (this.CurrentPageVm != null)
            {
                // 次の画面をインスタンス化せずにキャンセル判定のためにインスタンスを作成
                var e = new CancelEventArgs(false);

                // 内部の遷移前処理を実行する
                this.OnPageNavigating(e);

                // キャンセル要求があれば画面遷移しない
                if (e.Cancel)
                {
                    // A handler that set e.Cancel keeps the current page; nothing has been
                    // unregistered or wired at this point.
                    P7Log.Print(P7LogTypes.Normal, "NavigatePage終了(ページ遷移キャンセル)");
                    return;
                }

                // 内部の遷移後処理を実行する
                this.OnPageNavigated(EventArgs.Empty);

                // 遷移元のViewModelのイベント紐付けを解除
                this.UnRegisterPageEvents(this.CurrentPageVm);
            }

            // 遷移先のViewModelにイベントを紐付
            this.RegisterPageEvents(pageVm);
            // Embedded graph and monitor view models are page view models that are not navigated
            // to directly, so they need the same callbacks to reach this window. The first
            // matching case wins, and any page type not listed gets only the main registration.
            switch (pageVm)
            {
                // メンバに持つグラフ・モニタのページにもイベントの紐づけが必要
                case LoadFluctuationSuppressionBasePageVm lfsDbpVm:
                    this.RegisterPageEvents(lfsDbpVm.WaveGraphVm);
                    this.RegisterPageEvents(lfsDbpVm.FrequencyGraph);
                    this.RegisterPageEvents(lfsDbpVm.MonitorVm);
                    break;
                case A7PostAutoTuningPageVm a7PostAtVm:
                    this.RegisterPageEvents(a7PostAtVm.WaveGraphVm);
                    this.RegisterPageEvents(a7PostAtVm.FrequencyGraph);
                    this.RegisterPageEvents(a7PostAtVm.MonitorVm);
                    break;
                case LoggingFrequencyCharacteristicPageVm loggingFftPageVm:
                    this.RegisterPageEvents(loggingFftPageVm.FrequencyGraph);
                    break;
            }

            // 現在のページVMを切り替え
            this.CurrentPageVm = pageVm;

            // ページ切り替え完了
            this.OnPageNavigateCompleted(EventArgs.Empty);
            P7Log.Print(P7LogTypes.Normal, "NavigatePage終了");
        }

        /// <summary>
        /// ページ情報を解除
        /// </summary>
        protected virtual void UnRegisterNavigatePage()
        {
            // Clears the page without running the before-navigation hook or unregistering the old
            // page's events, then raises the completion event so the view can react to the empty
            // page.
            this.CurrentPageVm = null;

            // ページ切り替え完了
            this.OnPageNavigateCompleted(EventArgs.Empty);
            P7Log.Print(P7LogTypes.Normal, "NavigatePageを解除");
        }

        /// <summary>
        /// ページのViewModelのイベントを紐付ける
        /// </summary>
        /// <param name="pageVm">紐付けを行うPageのViewModel</param>
        protected virtual void RegisterPageEvents(PageVmBase pageVm)
        {
            // Pages get their navigation, splash, message and dialog abilities only through these
            // delegates, so a page that was never registered has these members unset.
            pageVm.NavigatePage = this.NavigatePage;
            pageVm.ShowSplash = this.ShowSplash;
            pageVm.CloseSplash = this.CloseSplash;
            pageVm.ShowMessageDialog = this.MessageDialogShow;
            pageVm.ShowDialogWindow = this.ShowDialogWindow;
        }

        /// <summary>
        /// ページのViewModelのイベント紐付けを解除する
        /// </summary>
        /// <param name="pageVm">紐付けを解除を行うPageのViewModel</param>
        protected virtual void UnRegisterPageEvents(PageVmBase pageVm)
        {
        }

        /// <summary>
        /// 画面遷移前に呼ぶメソッドを実行するイベント
        /// </summary>
        protected virtual void OnPageNavigating(CancelEventArgs e)
        {
            // With no handler, e.Cancel stays false and NavigatePage proceeds.
            this.PageNavigating?.Invoke(this, e);
        }

        /// <summary>
        /// 画面遷移後に呼ぶメソッドを実行するイベント
        /// </summary>
        protected virtual void OnPageNavigated(EventArgs e)
        {
            this.PageNavigated?.Invoke(this, e);
        }

        /// <summary>
        /// 画面遷移完了時にViewへ設定するメソッドを実行するイベント
        /// </summary>
        protected virtual void OnPageNavigateCompleted(EventArgs e)
        {
            this.PageNavigateCompleted?.Invoke(this, e);
        }

        /// <summary>
        /// ダイアログのViewModelのイベントを紐付ける
        /// </summary>
        /// <param name="dialogVm">紐付けを行うDialogのViewModel</param>
        protected virtual void RegisterDialogEvents(DialogVmBase dialogVm, WindowVmBase windowVm)
        {
            // Navigation, splash, message boxes and nested dialogs opened from a dialog act on the
            // dialog window's own view model, so nested dialogs are tracked in that window's list.
            // Closing is bound to this instance, the one that holds the dialog in childWindows.
            dialogVm.NavigatePage = windowVm.NavigatePage;
            dialogVm.ShowSplash = windowVm.ShowSplash;
            dialogVm.CloseSplash = windowVm.CloseSplash;
            dialogVm.ShowMessageDialog = windowVm.MessageDialogShow;
            dialogVm.ShowDialogWindow = windowVm.ShowDialogWindow;
            dialogVm.CloseDialogWindow = this.CloseWindowDialog;
        }

        /// <summary>
        /// ダイアログのViewModelのイベント紐付けを解除する
        /// </summary>
        /// <param name="dialogVm">紐付けを解除を行うDialogのViewModel</param>
        protected virtual void UnRegisterDialogEvents(DialogVmBase dialogVm)
        {
        }

        /// <summary>
        /// ダイアログ画面表示時に呼ぶイベント
        /// </summary>
        protected virtual void OnDialogShowing(EventArgs e)
        {
            // The null-conditional invoke makes raising the event a no-op when there are no
            // subscribers.
            this.DialogShowing?.Invoke(this, e);
        }
        #endregion

    }
}
