/*
 * View model for the battery refresh dialog. The refresh command first checks two motor setting
 * parameters. It then restarts a stopwatch kept on the ServoAmp, asks the amp to boot the refresh,
 * and hooks TimerCount to the 100 ms polling event, which counts down WaitTime and marks the run
 * Completed. The force-quit command and Closing ask the amp to stop the refresh, and
 * isEnableBatteryRefresh decides which of the two command buttons is enabled. Because the
 * stopwatch lives on the amp, a refresh still running from an earlier dialog is picked up again
 * when Amp is assigned. Motor and Amp must both be set before the commands are evaluated or
 * executed.
 */
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using System.Diagnostics;
using System.Linq;
using System.Windows;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.BatteryRefresh
{
    public class BatteryRefreshDialogVm : DialogVmBase
    {
        /// <summary>
        /// バッテリリフレッシュの待ち時間（単位：秒）
        /// </summary>
        private const int WaitTime = 300;

        /// <summary>
        /// Backing field for State; it is written by the commands, by TimerCount, by the Amp setter
        /// and by Amp_ConnectionChanged.
        /// </summary>
        private BatteryRefreshState state;

        /// <summary>
        /// ErrorOrForceQuit covers every unsuccessful end: a refusal from the parameter checks, a
        /// failed boot, a failed force quit and a successful force quit.
        /// </summary>
        public enum BatteryRefreshState : byte
        {
            /// <summary>
            /// 待機中
            /// </summary>
            Ready = 0,
            /// <summary>
            /// 動作中
            /// </summary>
            Running,
            /// <summary>
            /// 正常終了
            /// </summary>
            Completed,
            /// <summary>
            /// 異常終了（強制終了も）
            /// </summary>
            ErrorOrForceQuit
        }

        private ServoAmp amp;
        /// <summary>
        /// True while this dialog has no refresh running. It is false from a successful boot until
        /// completion or a successful force quit. It enables exactly one of the two commands and
        /// makes Closing ask for confirmation.
        /// </summary>
        private bool isEnableBatteryRefresh = true;

        public BatteryRefreshDialogVm()
        {
            // ダイアログ開始ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ開始");

            // バッテリリフレッシュ
            BatteryRefreshCommand = new DelegateCommand(ExecuteBatteryRefreshCommand, CanExecuteBatteryRefreshCommand);
            // 強制終了ボタン押下時のComand設定
            ForceQuitCommand = new DelegateCommand(ExecuteForceQuitCommand, CanExecuteForceQuitCommand);

            // 初期値設定
            OnPropertyChanged(() => State);
        }

        /// <summary>
        /// Motor
        /// </summary>
        public Motor Motor { get; set; }

        /// <summary>
        /// Ampが変更された時はイベントの修正を行う
        /// </summary>
        public ServoAmp Amp
        {
            get
            {
                return amp;
            }

            set
            {
                amp = value;
                // Removing the handler before adding it keeps at most one subscription when the
                // same amp is assigned again.
                amp.ConnectionChanged -= Amp_ConnectionChanged;
                amp.ConnectionChanged += Amp_ConnectionChanged;

                //起動時に動作中のバッテリリフレッシュが存在するか確認
                if (amp.BatteryRefreshElapsedStopWatch != null && amp.BatteryRefreshElapsedStopWatch.IsRunning)
                {
                    //動作中のバッテリリフレッシュが存在する場合操作を制御
                    State = BatteryRefreshState.Running;
                    // A stopwatch that is already running means a refresh was started by an
                    // earlier dialog instance, so the countdown and the button states are resumed
                    // here.
                    PollingManager.Instance.Event_Every100ms -= TimerCount;
                    PollingManager.Instance.Event_Every100ms += TimerCount;
                    isEnableBatteryRefresh = false;
                    BatteryRefreshCommand.RaiseCanExecuteChanged();
                    ForceQuitCommand.RaiseCanExecuteChanged();
                    OnPropertyChanged(() => State);
                }

            }
        }

        /// <summary>
        /// バッテリリフレッシュ用コマンド
        /// </summary>
        public DelegateCommand BatteryRefreshCommand { get; set; }

        /// <summary>
        /// 終了ボタン押下:コマンド
        /// </summary>
        public DelegateCommand ForceQuitCommand { get; set; }

        /// <summary>
        ///  バッテリリフレッシュ状態
        /// </summary>
        public BatteryRefreshState State
        {
            get
            {
                return state;
            }
            private set
            {
                state = value;
                OnPropertyChanged(() => State);
            }
        }

        /// <summary>
        /// 残り時間
        /// </summary>
        public string RestTime
        {
            get
            {
                // Example: with ElapsedTime 125, rest is 175 and the result is "2:55"; once past
                // WaitTime, rest is clamped to 0 and shows "0:00".
                long rest = WaitTime - ElapsedTime;
                if (rest < 0)
                {
                    rest = 0;
                }
                return (rest / 60).ToString() + ":" + (rest % 60).ToString("D2");
            }
        }

        /// <summary>
        /// 経過時間（秒）
        /// </summary>
        public long ElapsedTime
        {
            get
            {
                // Integer division truncates, so 1999 ms counts as 1 second.
                return AmpStopwatch.ElapsedMilliseconds / 1000;
            }
        }

        /// <summary>
        /// エラーメッセージ
        /// </summary>
        public string ErrorMessage { get; private set; }

        /// <summary>
        /// ダイアログタイトル
        /// </summary>
        public string Title
        {
            get
            {
                return Resources.TitleBatteryRefresh;
            }
        }

        /// <summary>
        /// サーボアンプ側の経過時間を計測しているクラス
        /// </summary>
        private Stopwatch AmpStopwatch
        {
            get
            {
                // The stopwatch is created lazily on the amp, so it outlives this dialog and is
                // shared with later instances.
                if (Amp.BatteryRefreshElapsedStopWatch == null)
                {
                    Amp.BatteryRefreshElapsedStopWatch = new Stopwatch();
                }

                //再起動時なら止まっているので前回の結果のリセット
                if (!Amp.BatteryRefreshElapsedStopWatch.IsRunning)
                {
                    // Once the stopwatch is stopped, the next read through this property zeroes
                    // it, so ElapsedTime becomes 0 and RestTime reads "5:00" again.
                    Amp.BatteryRefreshElapsedStopWatch.Reset();
                }
                return Amp.BatteryRefreshElapsedStopWatch;
            }
        }

        /// <summary>
        /// ダイアログ起動時の処理
        /// </summary>
        public override void Shown()
        {
            // Subscribes CheckOnline so both command buttons are re-evaluated every 100 ms while
            // the dialog is open.
            PollingManager.Instance.Event_Every100ms -= CheckOnline;
            PollingManager.Instance.Event_Every100ms += CheckOnline;
        }

        /// <summary>
        /// ダイアログを終了する。
        /// </summary>
        /// <param name="closeReason">閉じる理由</param>
        /// <returns>操作を無視する場合にかぎりtrue</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            //バッテリリフレッシュが走っている場合は確認する。
            if (!isEnableBatteryRefresh)
            {
                // Only asked while a refresh is running. Yes tries a force quit; Cancel closes the
                // dialog but leaves the refresh and the amp's stopwatch running.
                if (ShowMessageDialog(Resources.MsgConfirmCancelBatteryRefresh, MessageTypes.YesCancel)
                    == MessageBoxResult.Yes)
                {
                    //強制終了可能か聞いて反映。
                    if (Motor.IsOnline && Amp.ForceQuitBatteryRefresh())
                    {
                        // Dropping the stopwatch stops a later Amp assignment from seeing a
                        // running refresh; AmpStopwatch below then creates a fresh, stopped one.
                        Amp.BatteryRefreshElapsedStopWatch = null;
                        ShowMessageDialog(Resources.MsgForceCanceledBatteryRefresh, MessageTypes.Error);
                    }
                    else
                    {
                        //強制終了失敗の通知を上げてキャンセル。
                        ShowMessageDialog(Resources.MsgErrorBatteryRefreshForceCancelFailed, MessageTypes.Error);
                        // The force quit failed, so the dialog closes without stopping the
                        // stopwatch; the refresh is still treated as running when the dialog is
                        // reopened.
                        PollingManager.Instance.Event_Every100ms -= TimerCount;
                        PollingManager.Instance.Event_Every100ms -= CheckOnline;

                        if (amp != null)
                        {
                            amp.ConnectionChanged -= Amp_ConnectionChanged;
                        }

                        CloseAction?.Invoke();
                        return false;
                    }
                }
                else
                {
                    // On Cancel the stopwatch is left running on purpose, so a new dialog's Amp
                    // setter resumes the countdown.
                    PollingManager.Instance.Event_Every100ms -= TimerCount;
                    PollingManager.Instance.Event_Every100ms -= CheckOnline;

                    if (amp != null)
                    {
                        amp.ConnectionChanged -= Amp_ConnectionChanged;
                    }

                    CloseAction?.Invoke();
                    return false;
                }
            }

            // Normal close path, reached when no refresh is running or after a successful force
            // quit.
            AmpStopwatch.Stop();
            PollingManager.Instance.Event_Every100ms -= TimerCount;
            PollingManager.Instance.Event_Every100ms -= CheckOnline;

            if (amp != null)
            {
                amp.ConnectionChanged -= Amp_ConnectionChanged;
            }

            CloseAction?.Invoke();

            //ダイアログ終了ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ終了");
            // Every path returns false, so closing is never suppressed here.
            return false;
        }

        /// <summary>
        /// バッテリリフレッシュ実行。
        /// </summary>
        private void ExecuteBatteryRefreshCommand(object parameter)
        {
            //バッテリリフレッシュ実行ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ開始");

            // Pr0.15=[1]無効(簡易バッテリリフレッシュ無効)の時はバッテリリフレッシュ実行の制約による終了
            Parameter zeroPt15 = Motor.SettingParameters.Where(
                x => x.Assrotment == 0
                && x.No == 15).FirstOrDefault();
            // A missing parameter is refused in the same way as the value 1. In this case State
            // changes, but the stopwatch, the flag and the polling subscription are left
            // untouched.
            if (zeroPt15 == null
                || zeroPt15.Value == 1)
            {
                // 実行制約による終了のため「Error」メッセージ(失敗時と同様のメッセージ)を表示して終了
                State = BatteryRefreshState.ErrorOrForceQuit;
                ErrorMessage = Resources.MsgErrorCannotBatteryRefreshPr0_15;
                OnPropertyChanged(() => ErrorMessage);

                //バッテリリフレッシュ実行ログ
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ キャンセル(Pr0.15の値が1)");

                return;
            }

            // Pr0.01=[6]がの時はバッテリリフレッシュ実行の制約による終了
            Parameter zeroPt01 = Motor.SettingParameters.Where(
                x => x.Assrotment == 0
                && x.No == 1).FirstOrDefault();
            // Same refusal rule as above: a missing Pr0.01 is treated like the value 6.
            if (zeroPt01 == null
                || zeroPt01.Value == 6)
            {
                // 実行制約による終了のため「Error」メッセージ(失敗時と同様のメッセージ)を表示して終了
                State = BatteryRefreshState.ErrorOrForceQuit;
                ErrorMessage = Resources.MsgErrorCannotBatteryRefreshPr0_01;
                OnPropertyChanged(() => ErrorMessage);

                //バッテリリフレッシュ実行ログ
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ キャンセル(Pr0.01の値が6)");

                return;
            }

            // 経過時間リセット
            AmpStopwatch.Restart();
            // Raised right after the restart so the display shows the full "5:00" before the first
            // timer tick.
            OnPropertyChanged(() => RestTime);
            // バッテリリフレッシュ状態更新
            State = BatteryRefreshState.Running;

            // バッテリリフレッシュ実行
            if (!Amp.CanBootBatteryRefresh() || !Amp.BootBatteryRefresh())
            {
                // 実行失敗時は「Error」メッセージを表示して終了
                State = BatteryRefreshState.ErrorOrForceQuit;
                // The || operator short-circuits: BootBatteryRefresh is attempted only when
                // CanBootBatteryRefresh returns true, and either false result ends up here.
                ErrorMessage = Resources.MsgErrorRunBatteryRefresh;
                OnPropertyChanged(() => ErrorMessage);

                // Stopping the stopwatch keeps the Amp setter and Amp_ConnectionChanged from
                // treating this failed attempt as a running refresh.
                AmpStopwatch.Stop();
                OnPropertyChanged(() => RestTime);

                //バッテリリフレッシュ実行ログ
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ終了(コマンド実行失敗)");

                return;
            }

            // 動作中のバッテリリフレッシュの有効化
            PollingManager.Instance.Event_Every100ms -= TimerCount;
            // Only reached after a successful boot. Flipping the flag disables the refresh button
            // and enables force quit.
            PollingManager.Instance.Event_Every100ms += TimerCount;
            isEnableBatteryRefresh = false;

            // ボタン状態更新
            BatteryRefreshCommand.RaiseCanExecuteChanged();
            ForceQuitCommand.RaiseCanExecuteChanged();

            //バッテリリフレッシュ実行ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ終了");
        }

        /// <summary>
        /// バッテリリフレッシュ実行ボタン無効化条件
        /// </summary>
        /// <param name="arg"></param>
        /// <returns>バッテリリフレッシュ実行可能時はTrue</returns>
        private bool CanExecuteBatteryRefreshCommand(object arg)
        {
            // The motor must be online and no refresh may be running; CheckOnline re-evaluates
            // this every 100 ms.
            return isEnableBatteryRefresh && Motor.IsOnline;
        }

        /// <summary>
        /// 終了ボタン押下:コマンド
        /// </summary>
        private void ExecuteForceQuitCommand(object parameter)
        {
            //バッテリリフレッシュ強制終了 開始ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ強制終了 開始");

            // 強制終了可能か聞いて反映
            if (!Motor.IsOnline || !Amp.ForceQuitBatteryRefresh())
            {
                //強制終了失敗の通知を上げてキャンセル。
                State = BatteryRefreshState.ErrorOrForceQuit;
                // On failure the flag stays false and TimerCount stays subscribed, so the
                // countdown continues and the run can still reach Completed.
                ErrorMessage = Resources.MsgErrorBatteryRefreshForceCancelFailed;
                OnPropertyChanged(() => ErrorMessage);

                //バッテリリフレッシュ強制終了 終了ログ
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ強制終了 終了(コマンド実行失敗)");

                return;
            }

            // 実行経過の時間をリセットしてキャンセル
            AmpStopwatch.Stop();
            // The stopwatch is stopped before State changes, so the next RestTime read resets the
            // display to the full wait time.
            State = BatteryRefreshState.ErrorOrForceQuit;
            ErrorMessage = Resources.MsgForceCanceledBatteryRefresh;
            OnPropertyChanged(() => ErrorMessage);

            // バッテリリフレッシュ実行中のリロードイベントの状態を制御
            PollingManager.Instance.Event_Every100ms -= TimerCount;
            // Restores the idle button states: refresh enabled, force quit disabled.
            isEnableBatteryRefresh = true;
            BatteryRefreshCommand.RaiseCanExecuteChanged();
            ForceQuitCommand.RaiseCanExecuteChanged();

            //バッテリリフレッシュ強制終了 終了ログ
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:バッテリリフレッシュ強制終了 終了");
        }

        /// <summary>
        /// バッテリリフレッシュ強制終了ボタン無効化条件
        /// </summary>
        /// <param name="arg"></param>
        /// <returns>バッテリリフレッシュ強制終了可能時はTrue</returns>
        private bool CanExecuteForceQuitCommand(object arg)
        {
            //バッテリリフレッシュ中 かつ モーターとの通信がつながっている
            return !isEnableBatteryRefresh && Motor.IsOnline;
        }

        /// <summary>
        /// タイマーをアップデートし、経過時間
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TimerCount(object sender, PollingEventArgs e)
        {
            // The handler runs its body synchronously on the UI dispatcher, because it raises
            // property and CanExecute notifications for bound controls.
            Application.Current.Dispatcher.Invoke(() =>
            {
                OnPropertyChanged(() => RestTime);

                //待ち時間を超えたら終了
                if (ElapsedTime > WaitTime)
                {
                    // Completion fires on the first tick after more than 300 whole seconds, that
                    // is, once ElapsedTime reaches 301.
                    PollingManager.Instance.Event_Every100ms -= TimerCount;
                    State = BatteryRefreshState.Completed;
                    AmpStopwatch.Stop();
                    isEnableBatteryRefresh = true;
                    BatteryRefreshCommand.RaiseCanExecuteChanged();
                    ForceQuitCommand.RaiseCanExecuteChanged();
                }
            });
        }

        /// <summary>
        /// CommandのIsOnline監視をしている。
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CheckOnline(object sender, PollingEventArgs e)
        {
            Application.Current.Dispatcher.Invoke(() =>
            {
                // Re-evaluating both commands is enough for the buttons to follow Motor.IsOnline,
                // since both CanExecute methods read it.
                BatteryRefreshCommand.RaiseCanExecuteChanged();
                ForceQuitCommand.RaiseCanExecuteChanged();
            });
        }

        /// <summary>
        /// サーボアンプのオンライン状態が変化した際に状態を調べる
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="target"></param>
        private void Amp_ConnectionChanged(object sender, ServoAmp target)
        {
            Application.Current.Dispatcher.Invoke(() =>
            {
                // Only the displayed State is restored to Running. The timer subscription and the
                // flag are not changed here, and the running check reads the amp field rather than
                // target.
                if (target != null
                    && target.IsOnline
                    && amp.BatteryRefreshElapsedStopWatch != null 
                    && amp.BatteryRefreshElapsedStopWatch.IsRunning)
                {
                    //オンライン状態になり、動作中のバッテリリフレッシュが存在する場合は表示を「動作中」にする
                    State = BatteryRefreshState.Running;
                    OnPropertyChanged(() => State);
                }
            });
        }
    }
}
