/*
 * Drives the monitor page for servo amps, which either measures live data or plays back a file,
 * depending on SelectedMonitorType. Shown builds the per-device visibility list, hooks
 * CheckOnlineState to the 200 ms polling event, and starts measurement on a first show in
 * monitoring mode. Closing stops measurement or playback, stops the timers and unhooks the event.
 * Assigning SelectedAmp re-derives the sampling cycle, graph items, grid columns and x-axis, then
 * raises change notifications for each monitor item group. The start and stop commands toggle
 * IsMeasuring under lockMonitorTimer, while the device add, delete and rename hooks keep the
 * visibility list and temp files in step with the edited devices.
 */
using System;
using System.Linq;
using System.Windows.Threading;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.UserControls.Pt7DeviceTree;
using System.ComponentModel;
using System.Windows;
using System.Collections.Generic;
using SampleProject.ViewModel.Pages;
using System.Collections.ObjectModel;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// モニタページのVM
    /// </summary>
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        #region Public
        /// <summary>
        /// Gets or sets 対象アンプを取得・設定する
        /// </summary>
        public ServoAmp SelectedReplayAmp
        {
            get
            {
                return this.selectedReplayAmp;
            }

            set
            {
                this.selectedReplayAmp = value;
                this.OnPropertyChanged(() => SelectedReplayAmp);
                // Assigning through the SelectedAmp property runs its full refresh, so choosing a
                // replay amp also retargets every monitor grid and graph.
                this.SelectedAmp = this.SelectedReplayAmp;
            }
        }

        /// <summary>
        /// Gets or sets 見ている対象アンプを取得・設定する
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get
            {
                return this.selectedAmp;
            }

            set
            {
                // Runs with the outgoing amp, before the field is replaced, so it acts on the
                // previous selection; moving it below the assignment would change which amp it
                // receives.
                this.SetDigitalGraphItems(this.selectedAmp);

                // Only the field swap itself is guarded by lockSeek; the refresh calls below run
                // outside the lock.
                lock (this.lockSeek)
                {
                    this.selectedAmp = value;
                }

                this.OnPropertyChanged(() => SelectedAmp);

                // Refreshed first among the rebuild steps, so the graph creation and x-axis
                // adjustment below run after the cycle for the new amp is settled; MaxPlotValue
                // reads SelectedSamplingCycle.
                this.UpdateSamplingCycleForDeviceChanged();

                this.CreateGraphDisplayItems();
                this.CreateDigitalGraphItems(value);

                // Each per-group item list is re-announced so bindings reread it for the new amp;
                // the Exists and IsEnable flags are re-announced alongside them.
                this.OnPropertyChanged(() => MonitorItemInternal);
                this.OnPropertyChanged(() => MonitorItemPulse);
                this.OnPropertyChanged(() => MonitorItemEncorderInfo);
                this.OnPropertyChanged(() => MonitorItemAnalogInput);
                this.OnPropertyChanged(() => MonitorItemPhysicStatus);
                this.OnPropertyChanged(() => MonitorItemLogicInStatus);
                this.OnPropertyChanged(() => MonitorItemLogicOutStatus);
                this.OnPropertyChanged(() => ExistsMonitorItemAnalogInput);
                this.OnPropertyChanged(() => ExistsMultiMonitorItemAnalogInput);
                this.OnPropertyChanged(() => IsEnableForceOutputSignalChange);
                this.OnPropertyChanged(() => IsEnableMultiTurnClear);

                // The grid columns are rebuilt only if the view has registered this action; with
                // no subscriber the step is skipped.
                this.InitDataGridColumnsAction?.Invoke();
                this.ChangeAnalogGraphDataTarget();

                // SeekPosition is the slider value when monitoring and fileCurrentPos times
                // FileMonitorInterval in playback, so the new amp's graph opens at the same point.
                this.AdjustGraphXaxis(this.SeekPosition);
                this.SeekGraph();

                // For each digital graph row, the previously chosen signal is kept if the new list
                // has an item with the same DisplayName, otherwise the first item is used.
                // Example: a name found at index 3 stays on item 3; a name that is absent gives
                // IndexOf -1, so index 0 is used.
                foreach (DigitalGraphItem item in this.SelectedDigitalGraphItems)
                {
                    int index = item.DigitalGraphItems.Select(v => v.DisplayName).ToList().IndexOf(item.SelectedMonitorItem.DisplayName);
                    if (index == -1)
                    {
                        index = 0;
                    }

                    item.SelectedMonitorItem = item.DigitalGraphItems[index];
                }

                // Pulse state is reset with false after every selection change, including a change
                // to null.
                this.PulseReset(false);

                // 最大桁の内部状態項目を取得
                if (this.selectedAmp != null)
                {
                    // Picks the internal-status item with the most ScalingDecimalPlaces so the
                    // graph format fits the most precise value; an empty list gives null from
                    // FirstOrDefault, which is passed on unchanged.
                    MonitorItem item = this.selectedAmp.MonitorItemInternal.OrderByDescending(x => x.ScalingDecimalPlaces).FirstOrDefault();
                    this.SetMonitorGraphStringFormat(item);
                }
            }
        }

        /// <summary>
        /// Gets 現在のモードに応じたデバイス別表示情報リスト
        /// </summary>
        public ObservableCollection<DeviceVisibleInfo> MultiDeviceVisibleInfos
        {
            get
            {
                // Any mode other than Monitoring reads the file list; only Monitoring reads the
                // list that Shown rebuilds from the edited devices.
                if (this.SelectedMonitorType != MonitorTypes.Monitoring)
                {
                    return this.fileDeviceVisibleInfos;
                }

                return this.monitorDeviceVisibleInfos;
            }
        }

        /// <summary>
        /// Gets アンプ数に応じたX軸の最大値
        /// </summary>
        private int MaxPlotValue
        {
            get
            {
                // With no sampling cycle selected the result is 0. Otherwise the span is
                // MaxPlotCount times the cycle; for example, 1000 plots at a cycle of 2 give 2000.
                if (this.SelectedSamplingCycle == null)
                {
                    return 0;
                }

                return MaxPlotCount * this.SelectedSamplingCycle.Value;
            }
        }

        /// <summary>
        /// Gets 現在のモードに応じた最大プロット数
        /// </summary>
        private int MaxPlotValueForMode
        {
            get
            {
                // Live monitoring scales by the selected cycle, and playback scales by
                // FileMonitorInterval, so both give the span in the same units SeekPosition uses.
                if (this.SelectedMonitorType == MonitorTypes.Monitoring)
                {
                    return this.MaxPlotValue;
                }
                else
                {
                    return this.FileMonitorInterval * MaxPlotCount;
                }
            }
        }

        /// <summary>
        /// Gets オフラインモードの全アンプ取得結果
        /// </summary>
        private bool IsAllOfflineState
        {
            get
            {
                // オンラインアンプでイテレート、存在しない場合オフライン
                return PanatermManager.Instance.EditDevices.Count(d => d.IsOnline) == 0;
            }
        }

        /// <summary>
        /// Gets シーク位置
        /// </summary>
        private double SeekPosition
        {
            get
            {
                // In playback the record index is scaled by the interval: record 50 at an interval
                // of 4 gives 200.
                if (this.SelectedMonitorType == MonitorTypes.Monitoring)
                {
                    return this.SliderValue;
                }
                else
                {
                    return this.fileCurrentPos * this.FileMonitorInterval;
                }
            }
        }

        /// <summary>
        /// Gets 一時記録の1レコードあたりのサイズ
        /// </summary>
        private long TemporaryRecordSize
        {
            get
            {
                const long dataSize = 362L;
                return dataSize;
            }
        }
        #endregion

        #region ICommand
        /// <summary>
        /// Gets or sets 測定開始
        /// </summary>
        public DelegateCommand StartMonitorCommand { get; set; }

        /// <summary>
        /// Gets or sets 測定停止
        /// </summary>
        public DelegateCommand StopMonitorCommand { get; set; }

        /// <summary>
        /// Gets or sets 出力信号強制出力変更
        /// </summary>
        public DelegateCommand ForceOutputSignalChangeCommand { get; set; }

        /// <summary>
        /// Gets or sets 多回転リセット
        /// </summary>
        public DelegateCommand MultiTurnClearCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイル保存
        /// </summary>
        public DelegateCommand SaveFileCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイル読み込み
        /// </summary>
        public DelegateCommand LoadFileCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイル再生開始
        /// </summary>
        public DelegateCommand StartFilePlayCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイル再生停止
        /// </summary>
        public DelegateCommand StopFilePlayCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイル再生一時停止
        /// </summary>
        public DelegateCommand PauseFilePlayCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイルを巻き戻す
        /// </summary>
        public DelegateCommand RewindFileCommand { get; set; }

        /// <summary>
        /// Gets or sets ファイルを早送りする
        /// </summary>
        public DelegateCommand FastFowardFileCommand { get; set; }
        #endregion

        #region Public Method
        /// <summary>
        /// 表示
        /// </summary>
        public override void Shown()
        {
            P7Log.Print(P7LogTypes.Normal, $"初期表示処理 開始", 1);

            // Init and the purge of all temp files run once per instance, guarded by
            // isInitialized; later calls only rebuild the device list and hook the event again.
            if (!this.isInitialized)
            {
                this.isInitialized = true;

                this.Init();
                MonFileIO.DeleteAllTempFile();
            }

            // The visibility list is cleared and rebuilt from EditDevices on every show, so
            // devices added or removed while the page was hidden are picked up.
            this.monitorDeviceVisibleInfos.Clear();
            foreach (ServoAmp amp in PanatermManager.Instance.EditDevices)
            {
                var item = new DeviceVisibleInfo(amp);
                if (this.ChangeDataGridColumnsVisibilityAction != null)
                {
                    // The -= then += pair leaves the handler attached exactly once on the item.
                    item.ChangeDataGridColumnsVisibilityAction -= this.ChangeDataGridColumnsVisibilityAction;
                    item.ChangeDataGridColumnsVisibilityAction += this.ChangeDataGridColumnsVisibilityAction;
                }

                this.monitorDeviceVisibleInfos.Add(item);
            }

            // The same remove-then-add pattern keeps repeated Shown calls from stacking
            // CheckOnlineState on the 200 ms event; Closing removes it.
            PollingManager.Instance.Event_Every200ms -= this.CheckOnlineState;
            PollingManager.Instance.Event_Every200ms += this.CheckOnlineState;

            // モニタリング表示の場合のみ自動計測開始する
            if (this.SelectedMonitorType == MonitorTypes.Monitoring &&
                this.isVisibled == false)
            {
                // isVisibled is cleared in Closing, so measurement starts automatically on a show
                // that follows a close, not on a repeated Shown while the page is already visible.
                this.ExecuteStartMonitorCommand();
            }

            this.isVisibled = true;

            P7Log.Print(P7LogTypes.Normal, $"初期表示処理 終了", 1);
        }

        /// <summary>
        /// 終了
        /// </summary>
        /// <param name="closeReason">終了契機</param>
        /// <returns>キャンセルされた場合はtrue、されなければfalse。</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            P7Log.Print(P7LogTypes.Normal, $"終了処理 開始", 1);

            // Returns true to cancel the close while any device is force-outputting, unless the
            // reason is application exit, in which case the close goes ahead.
            if (PanatermManager.Instance.IsExistForceOutputingDevice() && closeReason != CloseReason.ExitAppcaition)
            {
                // 強制出力
                System.Windows.Application appInstance = System.Windows.Application.Current;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgCannotChangeTabForceOutput, appInstance.MainWindow);

                return true;
            }
            else
            {
                // An open force-output dialog is told to skip its confirmation message before it
                // is closed.
                if (this.forceOutputDialogVm != null)
                {
                    this.forceOutputDialogVm.IsSkipConfimMsg = true;
                    this.forceOutputDialogVm.CloseDialogWindow(this.forceOutputDialogVm);
                }

                // モニタリング中止
                if (this.SelectedMonitorType == MonitorTypes.Monitoring)
                {
                    // Only the activity that matches the current mode is stopped.
                    this.ExecuteStopMonitorCommand();
                }
                else
                {
                    this.ExecuteStopFilePlayCommand();
                }

                // The timers are stopped on every close path, but they are disposed and nulled
                // only when the reason is not RemoveDevice, so the timer objects survive a device
                // removal.
                this.monitorTimer?.Stop();
                this.filePlayTimer?.Stop();

                // デバイス削除時は破棄しない
                if (closeReason != CloseReason.RemoveDevice)
                {
                    this.monitorTimer?.Dispose();
                    this.monitorTimer = null;
                    this.filePlayTimer?.Dispose();
                    this.filePlayTimer = null;
                }

                // Unhooked so the polling event stops calling into a page that is no longer shown.
                PollingManager.Instance.Event_Every200ms -= this.CheckOnlineState;
                this.isVisibled = false;
                P7Log.Print(P7LogTypes.Normal, $"終了処理 終了", 1);
                return false;
            }
        }

        /// <summary>
        /// デバイスの変更をする
        /// </summary>
        /// <param name="item">変更対象</param>
        /// <returns>モデル変更が行われた場合はtrue</returns>
        public bool SetDevice(IDeviceTreeItem item)
        {
            P7Log.Print(P7LogTypes.Normal, $"対象デバイス変更 開始", 1);

            //ファイル再生の時は選択デバイスを変更しない
            if (this.SelectedMonitorType == MonitorTypes.FilePlayer)
            {
                // In playback the selection is left as it is, yet true is returned, so the caller
                // treats the request as accepted.
                return true;
            }

            // A force output in progress on the current amp blocks the switch; false tells the
            // caller that the selection was not changed.
            if (this.SelectedAmp != null && this.SelectedAmp.IsForceOutput())
            {
                //強制出力の時はデバイスの切り替えをしない
                P7Log.Print(P7LogTypes.Normal, $"対象デバイス変更 中止(強制出力中)", 1);
                System.Windows.Application appInstance = System.Windows.Application.Current;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgCannotChangeDeviceForceOutput, appInstance.MainWindow);

                return false;
            }

            if (item == null)
            {
                // A null tree item clears the selection, which runs the SelectedAmp setter's
                // refresh with null.
                if (this.SelectedAmp != null)
                {
                    this.SelectedAmp = null;
                }

                P7Log.Print(P7LogTypes.Abnormal, $"対象デバイス変更 終了(対象デバイスなし)", 1);
                return true; // 画面クリア
            }

            ServoAmp target = null;
            if (item is ServoAmp amp)
            {
                target = amp;
            }
            else
            {
                // A non-amp item is cast to Motor, and its owner is the first edited device whose
                // Childs contains it; if none matches, target stays null.
                target = PanatermManager.Instance.EditDevices.Where(x => x.Childs.Contains((Motor)item)).FirstOrDefault();
            }

            // The setter and the dialog retarget run only on an actual change, since the setter
            // rebuilds graphs and grids each time it runs.
            if (this.SelectedAmp != target)
            {
                this.SelectedAmp = target;

                // An open force-output dialog follows the new amp and reloads its signals.
                if (this.forceOutputDialogVm != null)
                {
                    this.forceOutputDialogVm.Amp = target;
                    this.forceOutputDialogVm.InitOutputSignals();
                }
            }

            P7Log.Print(P7LogTypes.Normal, $"対象デバイス変更 終了", 1);
            return true; // モデルの更新を行った。
        }

        /// <summary>
        /// スライダードラッグ開始
        /// </summary>
        public void DragStartedCommand()
        {
            P7Log.Print(P7LogTypes.Normal, $"ドラッグ開始 開始", 1);

            // Marks a manual slider drag as in progress; the start command clears this flag as
            // well.
            this.isSliderDrag = true;

            P7Log.Print(P7LogTypes.Normal, $"ドラッグ開始 終了", 1);
        }

        /// <summary>
        /// スライダードラッグ終了
        /// </summary>
        public void DragCompletedCommand()
        {
            P7Log.Print(P7LogTypes.Normal, $"ドラッグ完了 開始", 1);

            this.isSliderDrag = false;
            
            P7Log.Print(P7LogTypes.Normal, $"ドラッグ完了 終了", 1);
        }

        /// <summary>
        /// デバイス追加時の更新処理を行う。
        /// </summary>
        /// <param name="dmDevList">追加されたデバイスのリスト。</param>
        public void UpdateOnAddDevice(List<ServoAmp> dmDevList)
        {
            P7Log.Print(P7LogTypes.Normal, $"デバイス追加時の更新処理 開始", 1);

            // A null list logs and returns with nothing changed.
            if (dmDevList == null)
            {
                P7Log.Print(P7LogTypes.Normal, $"デバイス追加時の更新処理 終了(追加対象検出できず)", 1);
                return;
            }

            // Each added amp gets its monitor arrays, a visibility entry wired to the grid
            // visibility action, and its own temp file.
            foreach (ServoAmp amp in dmDevList)
            {
                this.InitAmpMonitorArray(amp);

                var item = new DeviceVisibleInfo(amp);
                item.ChangeDataGridColumnsVisibilityAction += this.ChangeDataGridColumnsVisibilityAction;
                this.monitorDeviceVisibleInfos.Add(item);
                this.OnPropertyChanged(() => this.MultiDeviceVisibleInfos);

                MonFileIO.InitTempFile(amp);
            }

            // In monitoring mode the target list and grid are rebuilt, then the columns of amps
            // not marked as display items are collapsed.
            if (this.SelectedMonitorType == MonitorTypes.Monitoring)
            {
                this.OnPropertyChanged(() => this.TargetAmps);
                this.InitMultiGridView();

                // TargetAmp外のアンプの列を非表示にする
                foreach (DeviceVisibleInfo item in this.MultiDeviceVisibleInfos)
                {
                    if (item.IsMonitorDisplayItem == false)
                    {
                        item.ChangeDataGridColumnsVisibilityAction?.Invoke(item.Amp, Visibility.Collapsed);
                    }
                }
            }

            P7Log.Print(P7LogTypes.Normal, $"デバイス追加時の更新処理 終了", 1);
        }


        /// <summary>
        /// デバイス削除時の更新処理を行う。
        /// </summary>
        /// <param name="amp">削除されるデバイス。</param>
        public void UpdateOnDeleteDevice(ServoAmp amp)
        {
            P7Log.Print(P7LogTypes.Normal, $"デバイス削除時の更新処理 開始", 1);

            // The deleted amp's entry, if present, is unhooked and removed; the remaining entries
            // then refresh their display names.
            DeviceVisibleInfo item = this.monitorDeviceVisibleInfos.Where(x => x.Amp == amp).FirstOrDefault();
            if (item != null)
            {
                item.ChangeDataGridColumnsVisibilityAction -= this.ChangeDataGridColumnsVisibilityAction;
                this.monitorDeviceVisibleInfos.Remove(item);
                this.OnPropertyChanged(() => this.MultiDeviceVisibleInfos);
            }

            foreach (DeviceVisibleInfo info in this.monitorDeviceVisibleInfos)
            {
                info.UpdateDisplayName();
            }

            // The deleted amp's temp file is removed even if no visibility entry was found.
            MonFileIO.RemoveTempFile(amp);

            // ファイル再生へ確実に遷移
            ServoAmp onlineDevice = PanatermManager.Instance.EditDevices.FirstOrDefault(d => !d.IsOfflineMode);
            // If every edited device is in offline mode, or none remain, the page switches to file
            // playback.
            if (onlineDevice == null)
            {
                this.SelectedMonitorType = MonitorTypes.FilePlayer;
            }

            // Recorded data counts as present when a measuring-target amp's first internal item
            // has command values; when none does, the unsaved-data prompt is cleared.
            ServoAmp recordDevice = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.IsMeasuringTarget && d.MonitorItemInternal.FirstOrDefault().CommandValues.Count > 0);
            if (recordDevice == null)
            {
                this.NeedsSaveConfirm = false;
            }

            // モニタリング中は表示対象を更新する
            if (this.SelectedMonitorType == MonitorTypes.Monitoring)
            {
                // The target list and grid are rebuilt and out-of-target columns collapsed, as in
                // the add hook.
                this.OnPropertyChanged(() => this.TargetAmps);
                this.InitMultiGridView();

                // TargetAmp外のアンプの列を非表示にする
                foreach (DeviceVisibleInfo info in this.MultiDeviceVisibleInfos)
                {
                    if (info.IsMonitorDisplayItem == false)
                    {
                        info.ChangeDataGridColumnsVisibilityAction?.Invoke(info.Amp, Visibility.Collapsed);
                    }
                }
            }

            P7Log.Print(P7LogTypes.Normal, $"デバイス削除時の更新処理 終了", 1);
        }

        /// <summary>
        /// 軸名称変更時の更新処理を行う。
        /// </summary>
        /// <param name="amp">更新対象。</param>
        public void UpdateOnChangeName(ServoAmp amp)
        {
            // Only the renamed amp's entry refreshes its name; an amp without an entry is ignored.
            DeviceVisibleInfo item = this.monitorDeviceVisibleInfos.Where(x => x.Amp == amp).FirstOrDefault();
            if (item != null)
            {
                item.UpdateDisplayName();
            }

            // 現在のDataGrid列名を名称変更に伴い更新する
            if (SelectedMonitorType == MonitorTypes.Monitoring)
            {
                // The column headers are rebuilt only in monitoring mode.
                this.InitDataGridColumnsAction?.Invoke();
            }
        }


        /// <summary>
        /// 強制出力ダイアログを閉じる
        /// </summary>
        public void CloseForceOutDialog()
        {
            // Does nothing when no force-output dialog is open.
            if (forceOutputDialogVm == null)
            {
                return;
            }

            this.forceOutputDialogVm.IsSkipConfimMsg = true;
            this.forceOutputDialogVm.CloseDialogWindow(this.forceOutputDialogVm);
        }

        /// <summary>
        /// モニタの全タブを強制更新する
        /// </summary>
        public void UpdateMonitorDataGrid()
        {
            // The grid is rebuilt first, then the selected amp refreshes its items before each
            // group is re-announced.
            this.InitMultiGridView();
            this.SelectedAmp?.UpdateMonitorItems();
            this.OnPropertyChanged(() => MonitorItemInternal);
            this.OnPropertyChanged(() => MonitorItemPulse);
            this.OnPropertyChanged(() => MonitorItemEncorderInfo);
            this.OnPropertyChanged(() => MonitorItemAnalogInput);
            this.OnPropertyChanged(() => MonitorItemPhysicStatus);
            this.OnPropertyChanged(() => MonitorItemLogicInStatus);
            this.OnPropertyChanged(() => MonitorItemLogicOutStatus);
        }

        /// <summary>
        /// 閉じ子リソースのリリース
        /// </summary>
        public void Dispose()
        {
            // Runs the managed cleanup and suppresses finalization.
            this.Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region Protected
        /// <summary>
        /// リソースを解放する。
        /// </summary>
        /// <param name="disposing">中でDisposeを呼ぶ場合は、true</param>
        protected virtual void Dispose(bool disposing)
        {
            // The disposed flag makes repeated calls do nothing; timers are closed, disposed and
            // nulled, and the temp files removed, only when disposing is true.
            if (!this.disposed)
            {
                if (disposing)
                {
                    // マネージリソース開放
                    this.monitorTimer?.Close();
                    this.monitorTimer?.Dispose();
                    this.monitorTimer = null;

                    this.filePlayTimer?.Close();
                    this.filePlayTimer?.Dispose();
                    this.filePlayTimer = null;

                    // ファイル削除
                    MonFileIO.DisposeTempFile();

                    // アンマネージドリソース開放
                    GC.SuppressFinalize(this);
                }
                this.disposed = true;
            }
        }
        #endregion

        #region Private
        /// <summary>
        /// 測定を開始する
        /// </summary>
        private void ExecuteStartMonitorCommand()
        {
            if (this.NeedsSaveConfirm)
            {
                // With unsaved data, Yes saves and continues, No continues without saving, and any
                // other result cancels the start.
                MessageBoxResult result = MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.YesNo,
                    Properties.Resources.MsgUnsavedMonitorData,
                    Application.Current.MainWindow);

                if (result == MessageBoxResult.Yes)
                {
                    this.ExecuteSaveFileCommand();
                }
                else if (result != MessageBoxResult.No)
                {
                    return;
                }
            }

            P7Log.Print(P7LogTypes.Normal, $"測定開始 開始", 1);

            // オンライン存在判定
            if (this.IsAllOfflineState == true)
            {
                // With no online edited device an error is shown and measurement does not start.
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Properties.Resources.MsgErrorAllAmpOfflineState,
                    Application.Current.MainWindow);

                P7Log.Print(P7LogTypes.Normal, $"測定開始 終了(全アンプオフライン)", 1);
                return;
            }

            // Runs with the current selection, before the per-device reset below.
            this.SetDigitalGraphItems(selectedAmp);

            // Every edited device is reset: its measured data is cleared, its temp file refreshed,
            // and only online amps are marked as measuring targets.
            foreach (ServoAmp amp in PanatermManager.Instance.EditDevices)
            {
                amp.ClearMonitorMeasuredData();
                MonFileIO.RefreshTempFile(amp);
                amp.IsMeasuringTarget = amp.IsOnline;

                if (this.SelectedSamplingCycle != null)
                {
                    // Each amp records the selected cycle; with none selected it keeps its current
                    // value.
                    amp.MonitorMeasuredData.SamplingCycle = this.SelectedSamplingCycle.Value;
                }

                foreach (MonitorItem item in amp.SelectedDigitalGraphItems)
                {
                    // The pin of each selected digital graph item is added as a high/low count
                    // target.
                    amp.MonitorMeasuredData.HighLowCountTarget.Add((byte)item.PinNo);
                }

                // 0にリセット
                foreach (MonitorItem item in amp.MonitorItemPhysicStatus)
                {
                    // The on/off counters start from zero for each new measurement.
                    item.OnOffCount = 0;
                    item.OnOffCounts.Clear();
                }

                foreach (MonitorItem item in amp.MonitorItemPulse)
                {
                    item.OffsetValue = 0;
                }

                this.NeedsSaveConfirm = false;
            }

            // IsMeasuring is set under lockMonitorTimer, the same lock the stop command holds
            // while it clears the flag.
            lock (this.lockMonitorTimer)
            {
                // ポリング開始
                this.IsMeasuring = true;
            }

            this.PulseReset(false);

            // The slider returns to a zero-width range at position 0 for the new run.
            this.isSliderDrag = false;
            this.SliderValue = 0d;
            this.SliderMaximum = 0d;
            this.SliderMinimum = 0d;

            // The axis starts at 0, and the graph is redrawn with the selected amp's cycle, which
            // the loop above has just set when a cycle is selected.
            this.AdjustGraphXaxis(0);
            this.UpdateGraph(this.SelectedAmp.MonitorMeasuredData.SamplingCycle);

            // The start time is captured here and re-announced through MonitoringDate.
            this.measurementDate = DateTime.Now;
            this.OnPropertyChanged(() => this.MonitoringDate);

            if (this.SelectedSamplingCycle != null)
            {
                // The timer is reconfigured for the cycle before Start; with no cycle chosen it is
                // started without reconfiguration.
                this.UpdateMonitorTimer(this.SelectedSamplingCycle.Value);
            }

            this.monitorTimer?.Start();

            P7Log.Print(P7LogTypes.Normal, $"測定開始 終了", 1);
        }

        /// <summary>
        /// 測定を停止する
        /// </summary>
        private void ExecuteStopMonitorCommand()
        {
            P7Log.Print(P7LogTypes.Normal, $"測定停止 開始", 1);
            lock (this.lockMonitorTimer)
            {
                // Guarded by IsMeasuring, so a second stop, or one from Closing when nothing is
                // being measured, does nothing.
                if (this.IsMeasuring)
                {
                    this.IsMeasuring = false;

                    this.monitorTimer?.Stop();

                    // Sets the unsaved-data flag that the next start command or a device deletion
                    // checks.
                    ServoAmp recordDevice = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.IsMeasuringTarget && d.MonitorItemInternal.FirstOrDefault().CommandValues.Count > 0);
                    if (recordDevice != null)
                    {
                        this.NeedsSaveConfirm = true;
                    }

                    // The graph and axis settle at the final slider position once polling has
                    // stopped.
                    this.AdjustGraphXaxis(this.SliderValue);
                    this.SeekGraph();

                    foreach (ServoAmp amp in PanatermManager.Instance.EditDevices.Where(d => d.IsMeasuringTarget))
                    {
                        // Each measured amp's grid shows the sample at the slider position: with
                        // slider 1000 and a cycle of 4 the index is 250 - 1 = 249.
                        this.UpdateGridOnSeekPositionValue(amp, (int)(this.SliderValue / amp.MonitorMeasuredData.SamplingCycle) - 1);
                    }
                }
            }

            P7Log.Print(P7LogTypes.Normal, $"測定停止 終了", 1);
        }

        /// <summary>
        /// 強制出力ダイアログを開く
        /// </summary>
        private void ExecuteForceOutputSignalCommand()
        {
            // The lock and the null check allow at most one dialog; a second request while one is
            // open returns at once.
            lock (this.forceOuputWindowLock)
            {
                if (this.forceOutputDialogVm != null)
                {
                    return;
                }

                this.forceOutputDialogVm = new ForceOutputDialogVm(SelectedAmp);
                // ForceOutputDialogClosed is hooked before the dialog is shown, so a close is
                // always reported back to the page.
                this.forceOutputDialogVm.ClosedEvent += this.ForceOutputDialogClosed;

                this.ShowDialogWindow(this.forceOutputDialogVm);
            }
        }
        #endregion
    }
}
