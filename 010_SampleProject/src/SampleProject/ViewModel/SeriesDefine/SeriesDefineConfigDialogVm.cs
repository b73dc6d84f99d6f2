/*
 * Edits which series definitions are enabled, then applies the result by moving database files and
 * restarting the application. The constructor builds SeriesItemsEnable and SeriesItemsDisable from
 * seriesDefineConfig. Double-clicks and the remove command move items between the two lists, and
 * loading a .db file adds a user series to the enabled side. Every move is also recorded in
 * tempEnableList, tempDisableList or tempLoadSeriesDict, and any non-empty record counts as an
 * edit, which enables Apply and makes Closing ask before discarding. Apply replays the records
 * through seriesDefineConfig, while a close that is not stopped calls RestoreStartingPoint.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using SolveRex;
using SolveRex.ViewModel;
using Microsoft.Win32;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.SeriesDefine;
using SampleProject.Properties;
using System.Windows;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.SeriesDefine
{
    /// <summary>シリーズ定義ファイル設定ビューモデル</summary>
    public class SeriesDefineConfigDialogVm : DialogVmBase
    {
        // --- Fields ---
        /// <summary>ファイル選択ダイアログのフィルター</summary>
        private readonly string dbFileFilter = @"PANATERM ver.7 DB File|*.db";

        /// <summary>データベースファイルパス</summary>
        private string dbPath;

        /// <summary>有効シリーズリスト</summary>
        private ObservableCollection<SeriesItem> seriesItemsEnable = new ObservableCollection<SeriesItem>();

        /// <summary>無効シリーズリスト</summary>
        private ObservableCollection<SeriesItem> seriesItemsDisable = new ObservableCollection<SeriesItem>();

        /// <summary>シリーズをコンフィグレーションをする</summary>
        private SeriesDefineConfig seriesDefineConfig;

        /// <summary>選択したシリーズアイテム</summary>
        private SeriesItem selectedItem;

        /// <summary>有効シリーズの一時記録リスト</summary>
        private List<SeriesItem> tempEnableList = new List<SeriesItem>();

        /// <summary>無効シリーズの一時記録リスト</summary>
        private List<SeriesItem> tempDisableList = new List<SeriesItem>();

        /// <summary>読込みシリーズの一時記録リスト</summary>
        private Dictionary<string, SeriesItem> tempLoadSeriesDict = new Dictionary<string, SeriesItem>();

        /// <summary>シリーズ定義ファイル設定ビューモデルのシリーズクラス</summary>
        public class SeriesItem
        {
            // --- Properties ---
            /// <summary>取得/設定：Name</summary>
            public string Name { get; set; }

            /// <summary>取得/設定：Enableの状態</summary>
            public bool IsEnable { get; set; } = true;
        }

        // --- Properties ---
        /// <summary>有効シリーズのリストプロパティ</summary>
        public ObservableCollection<SeriesItem> SeriesItemsEnable
        {
            get { return seriesItemsEnable; }
            set { seriesItemsEnable = value; }
        }

        /// <summary>無効シリーズのリストプロパティ</summary>
        public ObservableCollection<SeriesItem> SeriesItemsDisable
        {
            get { return seriesItemsDisable; }
            set { seriesItemsDisable = value; }
        }

        /// <summary>シリーズ定義ファイル設定ビューモデルのコンストラクタ</summary>
        public SeriesDefineConfigDialogVm()
        {
            // The config's lists pair a series name with a value that is compared against
            // GetDisableSeriesPath. An enabled series whose value appears there gets IsEnable
            // false: it stays in the enabled list and every move command refuses it.
            seriesDefineConfig = new SeriesDefineConfig();
            // 有効シリーズの無効化パスを取得
            List<string> tDisableSeriesPath = seriesDefineConfig.GetDisableSeriesPath();
            // 有効シリーズの一覧を作成
            foreach (KeyValuePair<string, string> pair in seriesDefineConfig.EnableSeriesList)
            {
                bool tIsDisablePath = tDisableSeriesPath.Contains(pair.Value);
                SeriesItemsEnable.Add(new SeriesItem() { Name = pair.Key, IsEnable = !tIsDisablePath });
            }

            // 無効シリーズの一覧を作成
            foreach (KeyValuePair<string, string> pair in seriesDefineConfig.DisableSeriesList)
            {
                // Disabled items keep the default IsEnable true, which lets the double-click guard
                // accept them for moving back.
                SeriesItemsDisable.Add(new SeriesItem() { Name = pair.Key });
            }

            // コマンド登録
            DataGridEnableRowDoubleClickCommand = new DelegateCommand(ExecuteDataGridEnableDoubleClick);
            // The double-click and remove handlers receive the row item as their argument, while
            // the read and apply handlers take none.
            DataGridDisableRowDoubleClickCommand = new DelegateCommand(ExecuteDataGridDisableDoubleClick);
            ReadDbFileCommand = new DelegateCommand(ExecuteReadDBFileCommand);
            RemoveCommand = new DelegateCommand(ExecuteRemoveCommand);
            ApplyCommand = new DelegateCommand(ExecuteApplyCommand);

            // 選択アイテムのnull初期化
            SelectedItem = null;
        }

        /// <summary>ウィンドウのタイトル名</summary>
        public string Title
        {
            get { return Resources.TitleSeriesDefineConfigDialog; }
        }

        #region コマンド
        /// <summary>有効シリーズ行ダブルクリックイベントのコマンドメソッド</summary>
        public DelegateCommand DataGridEnableRowDoubleClickCommand { get; private set; }

        /// <summary>無効シリーズ行ダブルクリックイベントのコマンドメソッド</summary>
        public DelegateCommand DataGridDisableRowDoubleClickCommand { get; private set; }

        /// <summary>読込みコマンドのメソッド</summary>
        public DelegateCommand ReadDbFileCommand { get; private set; }

        /// <summary>削除コマンドのメソッド</summary>
        public DelegateCommand RemoveCommand { get; private set; }

        /// <summary>適用コマンドのメソッド</summary>
        public DelegateCommand ApplyCommand { get; private set; }
        #endregion

        /// <summary>削除ボタンの有効状態</summary>
        public bool IsEnableRemoveButton
        {
            // The null-conditional yields false when the collection is null, since a lifted
            // comparison with null is false.
            get { return SeriesItemsEnable?.Count > 0; }
        }

        /// <summary>適用ボタンの有効状態</summary>
        public bool IsEnableApplyButton
        {
            get { return IsEditedSeriesConfig; }
        }

        /// <summary>データベースファイルパスのプロパティ</summary>
        public string DbPath
        {
            get { return dbPath; }
            set
            {
                dbPath = value;
                OnPropertyChanged(() => this.DbPath);
            }
        }

        /// <summary>選択アイテムのプロパティ</summary>
        public SeriesItem SelectedItem
        {
            get { return selectedItem; }
            set
            {
                selectedItem = value;
                OnPropertyChanged(() => this.SelectedItem);
            }
        }

        /// <summary>編集状態</summary>
        private bool IsEditedSeriesConfig
        {
            get
            {
                // Example: moving A from enabled to disabled puts it in tempDisableList. Moving it
                // back removes that record, so with nothing else pending the dialog no longer
                // counts as edited and Apply turns off.
                if (tempEnableList.Count > 0 || tempDisableList.Count > 0 || tempLoadSeriesDict.Count > 0)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>他の画面からこの画面に戻る時のメソッド</summary>
        /// <param name="closeReason">引数</param>
        /// <returns>false：継続、true：中断</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // 編集中の場合、確認表示
            if (this.IsEditedSeriesConfig)
            {
                // Answering No keeps the dialog open by returning true; Yes, or having no pending
                // edits, falls through to the rollback.
                if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgConfirmationNoSave, Application.Current.MainWindow) == MessageBoxResult.No)
                {
                    return true;
                }
            }

            // 変更点を戻す
            this.seriesDefineConfig.RestoreStartingPoint();

            // Returning false lets the close continue after the config has been rolled back.
            return false;
        }

        /// <summary>アイテムを移動する</summary>
        /// <param name="item">移動するアイテム</param>
        /// <param name="fromItems">移動元のアイテム配列</param>
        /// <param name="toItems">移動先のアイテム配列</param>
        private void MoveItem(SeriesItem item, Collection<SeriesItem> fromItems, Collection<SeriesItem> toItems)
        {
            // アイテムがnullの場合、処理を終了
            if (item == null)
            {
                // A null item leaves both collections and the remove-button state unchanged.
                return;
            }

            // 移動元のグループからアイテムを削除
            fromItems.Remove(item);

            // 移動先のグループにアイテムを追加
            if (!toItems.Contains(item))
            {
                // The Contains check keeps an item from appearing twice in the target. Collections
                // compare SeriesItem by reference, because the class does not override Equals.
                toItems.Add(item);
            }

            // 削除ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableRemoveButton);
        }

        /// <summary>有効シリーズ行ダブルクリックで無効リストに移動する</summary>
        /// <param name="e">有効シリーズのアイテム</param>
        private void ExecuteDataGridEnableDoubleClick(object e)
        {
            // Anything that is not a SeriesItem becomes null and is ignored, as are locked items
            // with IsEnable false.
            SeriesItem tTargetItem = e as SeriesItem;

            // 有効シリーズ以外の場合終了
            if (tTargetItem == null || !tTargetItem.IsEnable)
            {
                return;
            }

            // 移動
            this.MoveItem(tTargetItem, SeriesItemsEnable, SeriesItemsDisable);

            // 一時記録リストの位置バランスを保つ
            if (tempEnableList.Contains(tTargetItem))
            {
                // If the item was enabled during this session, disabling it just cancels that
                // record; otherwise it is recorded once as newly disabled. Example: a series that
                // was enabled at start and is disabled now lands only in tempDisableList.
                tempEnableList.Remove(tTargetItem);
            }
            else if (!tempDisableList.Contains(tTargetItem))
            {
                tempDisableList.Add(tTargetItem);
            }

            // 選択がすでに無効の場合、リセットする
            if (this.SelectedItem != null && !this.SelectedItem.IsEnable)
            {
                // A selection that points at a locked item is cleared after the move.
                this.SelectedItem = null;
            }

            // 適用ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableApplyButton);
        }

        /// <summary>無効シリーズ行ダブルクリックで有効リストに移動する</summary>
        /// <param name="e">無効シリーズのアイテム</param>
        private void ExecuteDataGridDisableDoubleClick(object e)
        {
            SeriesItem tTargetItem = e as SeriesItem;

            // 有効シリーズ以外の場合終了
            if (tTargetItem == null || !tTargetItem.IsEnable)
            {
                return;
            }

            // 移動
            this.MoveItem(tTargetItem, SeriesItemsDisable, SeriesItemsEnable);

            // 一時記録リストの位置バランスを保つ
            if (tempDisableList.Contains(tTargetItem))
            {
                // Mirror of the enable-side bookkeeping: re-enabling an item disabled in this
                // session drops its disable record, and otherwise the item is recorded once in
                // tempEnableList.
                tempDisableList.Remove(tTargetItem);
            }
            else if (!tempEnableList.Contains(tTargetItem))
            {
                tempEnableList.Add(tTargetItem);
            }

            // 適用ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableApplyButton);
        }

        /// <summary>読込みコマンドのメソッド</summary>
        private void ExecuteReadDBFileCommand()
        {
            // ファイル選択ダイアログを開く
            string tDbPath = this.GetOpenFilePath(string.Empty, this.dbFileFilter);

            // ファイルパスがない場合、戻る
            if (string.IsNullOrWhiteSpace(tDbPath))
            {
                // Returning when no path is chosen leaves DbPath and all records unchanged.
                return;
            }

            // ファイルパスの記録
            this.DbPath = tDbPath;

            // ファイルの有効確認
            if (seriesDefineConfig.IsLoadErrorUserSeries(tDbPath) != SeriesDefineConfig.LoadErrorDBStatus.Valid)
            {
                // DbPath is set before validation, so a rejected file stays displayed while the
                // error dialog is shown, and nothing is loaded or recorded.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgIsNotValidSeriesDb, Application.Current.MainWindow);
                return;
            }

            // 読込み処理を実行
            seriesDefineConfig.LoadUserSeries(tDbPath);

            // ファイル名取得
            string tFileName = Path.GetFileNameWithoutExtension(tDbPath);

            // The key is the file name without extension, so a file named UserA.db becomes series
            // UserA. Indexing overwrites, so loading the same name twice keeps one record holding
            // the latest item.
            SeriesItem tItem = new SeriesItem() { Name = tFileName };
            // 追加又は上書き
            this.tempLoadSeriesDict[tFileName] = tItem;

            // ユーザー定義が既に無効シリーズの中にある場合、移動して、その一時記録に削除する
            if (this.SeriesItemsDisable.Any(a => a.Name == tFileName))
            {
                // A disabled entry with the same name is taken out of the disabled list and out of
                // its disable record, so the series ends up on the enabled side.
                SeriesItem tSeries = this.SeriesItemsDisable.First(f => f.Name == tFileName);

                this.SeriesItemsDisable.Remove(tSeries);
                this.tempDisableList.Remove(tSeries);
            }

            // ユーザー定義が既に有効シリーズの中にない場合、有効シリーズに追加して、その一時記録に追加する
            if (!this.SeriesItemsEnable.Any(a => a.Name == tFileName))
            {
                // The item is added only when no enabled item has that name. Otherwise the
                // existing item stays, and the new item lives only in tempLoadSeriesDict, where
                // Apply finds it in neither list and moves nothing for it.
                SeriesItemsEnable.Add(tItem);
                this.tempEnableList.Add(tItem);
            }

            // 適用ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableApplyButton);
        }

        /// <summary>削除コマンドのメソッド</summary>
        /// <param name="e">有効シリーズのアイテム</param>
        private void ExecuteRemoveCommand(object e)
        {
            // Same as the enabled-list double-click, but without clearing the selection.
            SeriesItem tTargetItem = e as SeriesItem;

            // 有効シリーズ以外の場合終了
            if (tTargetItem == null || !tTargetItem.IsEnable)
            {
                return;
            }

            // 移動
            this.MoveItem(tTargetItem, SeriesItemsEnable, SeriesItemsDisable);

            // 一時記録リストの位置バランスを保つ
            if (tempEnableList.Contains(tTargetItem))
            {
                tempEnableList.Remove(tTargetItem);
            }
            else if (!tempDisableList.Contains(tTargetItem))
            {
                tempDisableList.Add(tTargetItem);
            }

            // 適用ボタンの有効状態を更新
            this.OnPropertyChanged(() => IsEnableApplyButton);
        }

        /// <summary>適用コマンドのメソッド</summary>
        private void ExecuteApplyCommand()
        {
            // 適用確認ポップアップ表示
            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgConfirmationRestart, Application.Current.MainWindow) == MessageBoxResult.Yes)
            {
                // Nothing is moved, logged or restarted unless the user answers Yes.
                P7Log.Print(P7LogTypes.Normal, "シリーズ定義ファイル移動：開始");

                // 有効シリーズリストの一時記録をfile化する
                foreach (var item in this.tempEnableList)
                {
                    // 移動できなかった場合、ログ出力
                    if (!seriesDefineConfig.MoveDbFileDisenableToEnable(item.Name))
                    {
                        // A failed move is only logged, and the loop goes on with the remaining
                        // items.
                        P7Log.Print(P7LogTypes.Abnormal, "シリーズ定義ファイル移動：失敗 item.Name:" + item.Name);
                    }
                }

                // 無効シリーズリストの一時記録をfile化する
                foreach (var item in this.tempDisableList)
                {
                    // 移動できなかった場合、ログ出力
                    if (!seriesDefineConfig.MoveDbFileEnableToDisenable(item.Name))
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "シリーズ定義ファイル移動：失敗 item.Name:" + item.Name);
                    }
                }

                // ユーザー定義リストの一時記録をfile化する
                foreach (var item in tempLoadSeriesDict.Values)
                {
                    // 有効リストにアイテムがある場合、それを優先して有効化する
                    if (this.SeriesItemsEnable.Contains(item))
                    {
                        // Runs after both record loops, so a loaded series is moved again
                        // according to the list that holds its item; the results of these calls
                        // are not checked.
                        seriesDefineConfig.MoveDbFileDisenableToEnable(item.Name);
                    }
                    // 有効リストにアイテムがなく、無効リストにアイテムがある場合、それに倣って無効化
                    else if (this.SeriesItemsDisable.Contains(item))
                    {
                        seriesDefineConfig.MoveDbFileEnableToDisenable(item.Name);
                    }
                }

                // バックアップファイルを削除
                seriesDefineConfig.CleanBackupSeries();

                P7Log.Print(P7LogTypes.Normal, "シリーズ定義ファイル移動：終了");

                // 再起動
                Application.Current.Shutdown();
                // Shutdown is requested on the WPF application, and then Windows Forms Restart
                // starts a new instance of the program.
                System.Windows.Forms.Application.Restart();
            }
        }
    }
}
