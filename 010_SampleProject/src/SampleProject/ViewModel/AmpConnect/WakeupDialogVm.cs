/*
 * Drives the startup-mode selection dialog, where the user picks create new, open file or read
 * from connected amps, and for reading picks which found devices to use. While the dialog is
 * shown, a once-a-second polling handler reloads application settings and asks WelvarexManager to
 * refresh its found devices. It then rebuilds Items on the UI thread, after which the tri-state
 * select-all box and the OK command's enabled state are recomputed. OK records the chosen mode and
 * copies the selected devices into selectedAmps. Closing stops polling and, on a worker thread,
 * releases amp executions outside that selection and disconnects other amps.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.Logs;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;

namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// 起動モード選択ダイアログvm
    /// </summary>
    public class WakeupDialogVm : DialogVmBase, IDisposable
    {
        #region フィールド

        /// <summary>
        /// Milliseconds that ReleaseUnusedAmpExecution sleeps on its worker thread before releasing
        /// executions, giving the agent time to finish as its comment says.
        /// </summary>
        private const int ReleaseUnusedAmpExecutionInterval = 1000;
        /// <summary>
        /// Set by Dispose(bool) so that repeated Dispose calls return early.
        /// </summary>
        private bool disposed = false;

        #endregion フィールド

        #region エナム

        /// <summary>
        /// 選択種別
        /// </summary>
        public enum SelectTypes
        {
            /// <summary>
            /// 未選択
            /// </summary>
            Non = 0,

            /// <summary>
            /// 新規作成
            /// </summary>
            CreateNew = 1,

            /// <summary>
            /// ファイル読込
            /// </summary>
            OpenFile = 2,

            /// <summary>
            /// DSP読み取り
            /// </summary>
            ReadDevice = 3
        }
        
        #endregion

        /// <summary>
        /// OkCommand is paired with CanExecuteOkCommand, so the OK button is enabled only while a
        /// mode other than ReadDevice is chosen or at least one item is selected.
        /// </summary>
        public WakeupDialogVm() : base()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ開始", 1);

            OkCommand = new DelegateCommand(ExecuteOkCommand, CanExecuteOkCommand);
            SelectedItemChangedCommand = new DelegateCommand(ExecuteSelectedItemChangedCommand);
        }

        #region プロパティ

        /// <summary>
        /// ダイアログタイトル
        /// </summary>
        public string Title => Resources.StartupModeSelection;

        /// <summary>
        /// The default is ReadDevice, so when the dialog opens OK stays disabled until
        /// SelectedItems has an entry.
        /// </summary>
        private SelectTypes selectType = SelectTypes.ReadDevice;

        /// <summary>
        /// 選択種別
        /// </summary>
        public SelectTypes SelectedType
        {
            get
            {
                return selectType;
            }
            set
            {
                selectType = value;
                OnPropertyChanged(() => SelectedType);
                // CanExecuteOkCommand depends on SelectedType, so the button state must be
                // re-evaluated on every change.
                OkCommand.RaiseCanExecuteChanged();
            }
        }
        /// <summary>
        /// 決定された選択種別
        /// </summary>
        public SelectTypes ResultSelectedType { get; private set; }

        private bool? isAllChecked = false;
        /// <summary>
        /// 全選択チェック状態
        /// </summary>
        public bool? IsAllChecked
        {
            get
            {
                return isAllChecked;
            }
            set
            {
                // Null is the indeterminate state set for a mixed selection and must not touch the
                // items; true or false is pushed into every enabled item, leaving disabled items
                // as they were.
                if (value != null)
                {
                    foreach (var item in Items.Where(d => d.IsEnabled))
                    {
                        item.IsSelected = (bool)value;
                    }
                }
                isAllChecked = value;
                OnPropertyChanged(() => IsAllChecked);
            }
        }

        /// <summary>
        /// 全選択チェック状態変更可否
        /// </summary>
        public bool IsAllCheckedEnabled
        {
            get
            {
                // ドライバのみある場合は、すべての選択をしない
                foreach (var item in Items)
                {
                    // True as soon as one enabled Device-type item exists. Example: one enabled
                    // driver item plus one disabled device item gives false, so the select-all box
                    // is disabled.
                    if (item.Type == StyleType.Device && item.IsEnabled)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        /// <summary>
        /// 選択肢
        /// </summary>
        public ObservableCollection<DeviceSelectorItem> Items { get; set; } = new ObservableCollection<DeviceSelectorItem>();

        /// <summary>
        /// 選択したアイテム
        /// </summary>
        public List<DeviceSelectorItem> SelectedItems { get; set; } = new List<DeviceSelectorItem>();

        /// <summary>
        /// オンライン接続ラジオボタン
        /// </summary>
        public string BootMenuRadioButtonOnlineSelect { get; } = Resources.AmpRead;

        /// <summary>
        /// オンライン接続枠テキスト
        /// </summary>
        public string OnlineDeviceSelectTitle { get; } = Resources.ConnectedAmp;

        /// <summary>
        /// 接続サーボが見つからないメッセージ
        /// </summary>
        public string OnlineNotFoundText { get; } = Resources.Searching;

        #endregion

        #region コマンド

        /// <summary>
        /// ウィンドウを閉じるボタンが押されたときに発生
        /// </summary>
        public DelegateCommand CloseCommand { get; set; }
        /// <summary>
        /// OKボタンが押されたときに発生
        /// </summary>
        public DelegateCommand OkCommand { get; set; }
        /// <summary>
        /// 選択変更処理
        /// </summary>
        public DelegateCommand SelectedItemChangedCommand { get; private set; }

        #endregion コマンド

        #region パブリックメソッド

        /// <summary>
        /// ダイアログ初期化
        /// </summary>
        public override void Shown()
        {
            // Reset on every show so that settings which failed to load before are tried again.
            existAppSettingsFile = true;

            // Runs once before polling starts, so leftover executions are released before the
            // first device search.
            ReleaseAmpExecutionByNonExistPId();
            // An immediate search fills Items without waiting for the first one-second tick.
            DeviceSearchPolling(null, null);
            // Removing before adding keeps exactly one subscription even if Shown runs more than
            // once; Closing removes it again.
            PollingManager.Instance.Event_Every1sec -= DeviceSearchPolling;
            PollingManager.Instance.Event_Every1sec += DeviceSearchPolling;

            WelvarexManager.Instance.GetProductInfoDB();
        }

        /// <summary>
        /// ダイアログを閉じようとする
        /// </summary>
        /// <param name="closeReason">閉じる理由</param>
        /// <returns>閉じるのをキャンセルするならtrueを返す</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Unsubscribing first means no polling tick rebuilds Items while amps are being
            // released.
            PollingManager.Instance.Event_Every1sec -= DeviceSearchPolling;

            // This is async void and returns at its first await, so Closing does not wait for the
            // release or disconnection to finish.
            ReleaseUnusedAmpExecution();

            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ終了", 1);

            // Always false, so closing is never cancelled.
            return false;
        }

        /// <summary>
        /// Dispose処理
        /// (System.IDisposableの実装)
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <param name="disposing">マネージオブジェクト解放指示フラグ</param>
        /// <remarks>
        /// 本処理はサブクラス向けです。
        /// サブクラスはマネージオブジェクトへの参照を解放してください。
        /// </remarks>
        protected virtual void Dispose(bool disposing)
        {
            if (this.disposed)
            {
                return;
            }

            // Nothing is released here; the object is only marked as disposed.
            this.disposed = true;
        }

        #endregion パブリックメソッド

        #region プライベートメソッド

        /// <summary>
        /// デバイス探索定期処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DeviceSearchPolling(object sender, EventArgs e)
        {
            // On the first failed load the flag is cleared and this tick skips UpdateDevices.
            // Later ticks take the else branch and update with null settings, so the error dialog
            // appears at most once per showing.
            if (existAppSettingsFile)
            {
                AppSettings appSettings = AppSettings.Instance;
                if (!appSettings.Load())
                {
                    existAppSettingsFile = false;
                    // The active window, or null if none is active, is passed as the message
                    // dialog's owner.
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        Window window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Resources.MsgErrorCannotReadAppSettingsFileForCheckExecution, string.Empty), window);
                    });
                }
                else
                {
                    WelvarexManager.Instance.UpdateDevices(ProtocolTypes.Mock, appSettings);
                }
            }
            else
            {
                    WelvarexManager.Instance.UpdateDevices(ProtocolTypes.Mock, null);
            }

            // Invoke runs ItemsUpdate on the UI thread and blocks until it finishes, so the bound
            // Items collection is changed only there.
            Application.Current.Dispatcher.Invoke(() =>
            {
                ItemsUpdate();
            });
        }

        /// <summary>
        /// 非正常終了後の起動ではないサーボのプロセスかどうか判定
        /// </summary>
        private async void ReleaseUnusedAmpExecution()
        {
            // A load failure shows an error and skips the release entirely; a null
            // AmpExecutionInfos also means there is nothing to release.
            AppSettings appSettings = AppSettings.Instance;
            if (!appSettings.Load())
            {
                Application.Current.Dispatcher.Invoke(() =>
                {
                    Window window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Resources.MsgErrorCannotReadAppSettingsFile, string.Empty), window);
                });
                return;
            }
            if (appSettings.AmpExecutionInfos == null)
            {
                return;
            }

            // The sleep runs on a thread-pool thread so the UI is not blocked. The A6 snapshot is
            // taken first because the later steps change ExecutionAmps. DisconnectOtherAmpsForA6
            // must run before DisconnectOtherAmps, which relies on it.
            await Task.Run(() =>
            {
                // 切断前処理で書き換わるので知っておく
                List<ServoAmp> connectedOtherAmps = new List<ServoAmp>(WelvarexManager.Instance.ExecutionAmps.Where(x => x.IsA6));

                // AmpConnect-Agent処理終了を待つ
                System.Threading.Thread.Sleep(ReleaseUnusedAmpExecutionInterval);
                // The chosen amps are kept only when OK was pressed with ReadDevice. For other
                // modes, or a close without OK (ResultSelectedType still Non), an empty list is
                // passed.
                WelvarexManager.Instance.ReleaseUnusedAmpExecution(appSettings, ResultSelectedType == SelectTypes.ReadDevice ? selectedAmps : new List<ServoAmp>());

                // A6サーボの場合はA6サーボ同士の切断前処理を実行して切断
                WelvarexManager.Instance.DisconnectOtherAmpsForA6(connectedOtherAmps);
                // A6サーボの場合はA6サーボ同士の切断前処理が実行してあるのを前提
                WelvarexManager.Instance.DisconnectOtherAmps();
            });
        }

        /// <summary>
        /// 正常終了せず起動している場合
        /// </summary>
        private void ReleaseAmpExecutionByNonExistPId()
        {
            // 新規作成は対象外
            if (!existAppSettingsFile)
            {
                // Shown sets the flag to true just before calling this, so from there this early
                // return is not taken.
                return;
            }

            AppSettings appSettings = AppSettings.Instance;
            if (!appSettings.Load())
            {
                // Clearing the flag makes the following polling skip loading and call
                // UpdateDevices with null settings.
                existAppSettingsFile = false;
                Application.Current.Dispatcher.Invoke(() =>
                {
                    Window window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Resources.MsgErrorCannotReadAppSettingsFileForCheckExecution, string.Empty), window);
                });
                return;
            }
            if (appSettings.AmpExecutionInfos == null)
            {
                return;
            }

            WelvarexManager.Instance.ReleaseAmpExecutionByNonExistPId(appSettings);
        }

        /// <summary>
        /// アイテム更新処理
        /// </summary>
        private void ItemsUpdate()
        {
            // 現在排出されているアイテムのうち競合サーボのアイテムを取得
            List<DeviceSelectorItem> removeConflictsItems = Items.Where(x => x.IsCompetition).ToList();

            // 現在排出されているアイテムのうち非競合サーボのアイテムを取得
            foreach (DeviceSelectorItem item in Items.Where(x => !x.IsCompetition))
            {
                // 非競合サーボのアイテムのうち、検索されていないサーボを取得
                if (!WelvarexManager.Instance.FoundDevices.Any(x => x.PIN == item.Device.PIN))
                {
                    // Non-competition items stay while their PIN is still found, so the user's
                    // check state on them survives polling; devices no longer found are dropped.
                    removeConflictsItems.Add(item);
                }
            }

            // Items are removed only after collecting them, because Items cannot be changed while
            // it is being enumerated.
            foreach (DeviceSelectorItem item in removeConflictsItems)
            {
                Items.Remove(item);
            }

            // Competition devices are rebuilt on every tick and appended at the end, using the
            // DeviceSelectorItem constructor's default selection and enabled state.
            foreach (ServoAmp device in WelvarexManager.Instance.FoundDevices.Where(x => x.IsCompetition))
            {
                // Competition items were already removed above, so this catches a remaining
                // non-competition item with the same non-empty PIN, such as a device that has just
                // become competing.
                DeviceSelectorItem item = Items.FirstOrDefault(x => !string.IsNullOrEmpty(x.Device.PIN) && x.Device.PIN == device.PIN);
                if (item != null)
                {
                    Items.Remove(item);
                }

                Items.Add(new DeviceSelectorItem(device, StyleType.Device));
            }
            
            foreach (var device in WelvarexManager.Instance.FoundDevices.Where(x => !x.IsCompetition))
            {
                // New non-competition devices start selected and enabled; ones already listed keep
                // their current state.
                if (!Items.Any(x => x.Device.PIN == device.PIN))
                {
                    DeviceSelectorItem item = new DeviceSelectorItem(device, StyleType.Device)
                    {
                        IsSelected = true,
                        IsEnabled = true
                    };
                    Items.Add(item);
                }
            }

            // Recomputes the select-all state and OK availability from the rebuilt list.
            ExecuteSelectedItemChangedCommand();
        }

        // 起動モード決定のアクション
        private void ExecuteOkCommand()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:起動開始", 1);

            // Recorded before the limit check, so it stays set even when the dialog remains open.
            ResultSelectedType = SelectedType;

            // At most 32 selected devices may be read; with 33 an error is shown and the dialog
            // stays open.
            if (ResultSelectedType == SelectTypes.ReadDevice && SelectedItems.Count > 32)
            {
                Window window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Resources.MsgErrorNumberOfConnectionsExceeded, string.Empty), window);
                return;
            }
            else
            {
                foreach (var selected in SelectedItems)
                {
                    // ReleaseUnusedAmpExecution reads selectedAmps when the dialog closes; entries
                    // are appended to what the list already holds.
                    selectedAmps.Add(selected.Device);
                }
                CloseDialogWindow(this);
            }

            // Reached only on the closing path, because the limit error returns before this.
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:起動終了", 1);
        }

        // 選択変更アクション
        private void ExecuteSelectedItemChangedCommand()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:デバイス選択変更開始", 1);

            // Without an enabled device item the select-all value is left unchanged; only its
            // enabled state and OK availability are refreshed.
            if (!IsAllCheckedEnabled)
            {
                OnPropertyChanged(() => IsAllCheckedEnabled);
                OkCommand.RaiseCanExecuteChanged();
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:デバイス選択変更終了", 1);
                return;
            }

            // "all" means no enabled item is unchecked and "non" means no enabled item is checked.
            // Example: three enabled items with two checked give false and false, so the box
            // becomes indeterminate (null). At least one enabled item exists here, so both cannot
            // be true.
            bool? all = !Items.Any(d => d.IsEnabled && !d.IsSelected);
            bool? non = !Items.Any(d => d.IsEnabled && d.IsSelected);

            // すべて選択された場合はチェック済み
            if (all == true)
            {
                // Going through the setter also sets every enabled item to selected, which they
                // already are.
                IsAllChecked = true;
                OnPropertyChanged(() => IsAllCheckedEnabled);
                OkCommand.RaiseCanExecuteChanged();
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:デバイス選択変更終了", 1);
                return;
            }
            // すべて未選択の場合はチェックなし
            if (non == true)
            {
                IsAllChecked = false;
                OnPropertyChanged(() => IsAllCheckedEnabled);
                OkCommand.RaiseCanExecuteChanged();
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:デバイス選択変更終了", 1);
                return;
            }
            // それ以外
            IsAllChecked = null;
            OnPropertyChanged(() => IsAllCheckedEnabled);
            OkCommand.RaiseCanExecuteChanged();
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:デバイス選択変更終了", 1);
        }

        #endregion プライベートメソッド

        #region キャンセル可否

        // 起動モード決定可否
        private bool CanExecuteOkCommand()
        {
            // ダイアログ表示時は何も検出していないか、OKを押下することはできない
            if (SelectedType == SelectTypes.ReadDevice && SelectedItems.Count == 0)
            {
                // ReadDevice needs at least one selected item; the other modes are always allowed.
                return false;
            }

            return true;
        }

        #endregion キャンセル可否

        /// <summary>
        /// Shared by Shown, ReleaseAmpExecutionByNonExistPId and DeviceSearchPolling; false means
        /// the settings could not be loaded during this showing.
        /// </summary>
        private bool existAppSettingsFile = true;

        // 選択デバイス
        List<ServoAmp> selectedAmps = new List<ServoAmp>();
    }
}
