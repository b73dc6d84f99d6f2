/*
 * Drives the page that runs a standard tuning pass and reports its progress. The Start command may
 * first write fixed values, then locks the Return button and starts the shared A7TuningModel
 * singleton. The model's events then report back to this page. Shown subscribes five model events
 * and clears the six step flags. Closing refuses while tuning runs and otherwise unsubscribes
 * them, so Shown and Closing must be called in pairs or the singleton would call this page more
 * than once per event. Progress events mark steps done and, at Step6_2, set IsTuningCompleted,
 * which asks the host to enable the next page. Alarms, command errors and user cancels end the run
 * and close the dialog through the close callback.
 */
namespace SampleProject.ViewModel.A7StandardTuning
{
#region 

using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Device;
using SampleProject.Model.Entity;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SampleProject.Utility;
using SampleProject.ViewModel.Pages;
using Application = System.Windows.Application;

#endregion

/// <summary>
/// 標準チューニング2ページ
/// </summary>
public class AutoAdjustmentA7Step2PageVm : A7StepPageVmBase
{
    #region Constructors

    /// <summary>
    /// コンストラクタ
    /// </summary>
    /// <param name="closeEvent">閉じる操作を実行させるイベント</param>
    /// <param name="moveEvent">設定ページに戻るイベント</param>
    /// <param name="nextEvent">標準チューニング3ページに移れるようにするイベント</param>
    public AutoAdjustmentA7Step2PageVm(Action<object> closeEvent, Action<object> moveEvent, Action<object> nextEvent)
    {
        // Each command wraps a private handler of this page, and the three callbacks are kept for
        // the page's lifetime; the host decides what closing, returning and enabling Next actually
        // do.
        this.StartCommand = new DelegateCommand(this.ExecuteStartCommand);
        this.StopCommand = new DelegateCommand(this.ExecuteStopCommand);
        this.ReturnCommand = new DelegateCommand(this.ExecuteReturnCommand);
        this.CloseA7TuningDialogEvent = closeEvent;
        this.MoveSettingPageEvent = moveEvent;
        this.EnableNextCommandEvent = nextEvent;
    }
    #endregion

    #region Properties

    /// <summary>
    /// 各ステップのチューニング結果
    /// </summary>
    public ObservableCollection<bool> TuningResults { get; set; } = new ObservableCollection<bool>() { false, false, false, false, false, false };

    /// <summary>
    /// 戻るボタンが押下可能かどうか
    /// </summary>
    public bool IsEnableReturnButton { get; set; } = true;

    /// <summary>
    /// 標準チューニングModelの取得
    /// </summary>
    public A7TuningModel TuningModel => A7TuningModel.Instance;

    /// <summary>
    /// 開始ボタンコマンド
    /// </summary>
    public DelegateCommand StartCommand { get; }

    /// <summary>
    /// 中止ボタンコマンド
    /// </summary>
    public DelegateCommand StopCommand { get; }

    /// <summary>
    /// 戻るボタンコマンド
    /// </summary>
    public DelegateCommand ReturnCommand { get; }

    /// <summary>
    /// チューニングが実行中かどうか
    /// </summary>
    public bool IsTuning => this.TuningModel.IsTuning;

    /// <summary>
    /// スタートボタンが押下可能かどうか
    /// </summary>
    public bool IsEnableStartButton => !this.TuningModel.IsTuning;

    /// <summary>
    /// チューニングの完了判定
    /// </summary>
    public bool IsTuningCompleted
    {
        // Backed by isTuningCompleted; only ReceiveAdjustConditionsEvent sets it in the code
        // shown.
        get => isTuningCompleted;

        set
        {
            isTuningCompleted = value;
            OnPropertyChanged(() => IsTuningCompleted);

            // Only a true value calls the host. Assigning false just raises the change
            // notification and never asks the host to disable Next again.
            if (isTuningCompleted)
            {
                EnableNextCommandEvent(this);
            }
        }
    }

    /// <summary>
    /// 負荷変動抑止を実行するかどうか
    /// </summary>
    public bool IsEnableLoadFluctuationSuppression => this.TuningModel.Pref.IsExecStep3;

    /// <summary>
    /// 剛性を実行するかどうか
    /// </summary>
    public bool IsEnableRigidity => this.TuningModel.Pref.IsExecStep4;

    /// <summary>
    /// トリガー待機状態
    /// </summary>
    public bool IsWaitingTrigger => this.TuningModel.Target!.WaveMeasurementStatus == Pt7DeviceTree.WaveMeasurementStatus.Trigger;

    /// <summary>
    /// 剛性1回目実行済み
    /// </summary>
    public bool IsStep4Phase2Running => this.TuningModel.IsStep4Phase2;
    #endregion

    #region Action

    /// <summary>
    /// 閉じる操作を実行させるイベント
    /// </summary>
    public Action<object> CloseA7TuningDialogEvent { get; set; }

    /// <summary>
    /// 設定ページに戻る
    /// </summary>
    public Action<object> MoveSettingPageEvent { get; set; }

    /// <summary>
    /// 標準チューニング3ページに移れるようにする
    /// </summary>
    public Action<object> EnableNextCommandEvent { get; set; }

    #endregion

    #region Methods

    /// <summary>
    /// ページを表示したときの処理
    /// </summary>
    public override void Shown()
    {
        // イベント登録
        this.TuningModel.ReceiveAdjustConditionsEvent += this.ReceiveAdjustConditionsEvent;
        // Shown adds these handlers every time it runs, so each Shown must be followed by the
        // matching removals in Closing before the page is shown again.
        this.TuningModel.CommandErrorAlertMessageEvent += this.CommandErrorAlertMessageEvent;
        this.TuningModel.StopTuningForUserCancelEvent += this.StopTuningForUserCancelEvent;
        this.TuningModel.MoveRequestPLCCommandEvent += this.MoveRequestPLCCommandEvent;
        this.TuningModel.StopRequestPLCCommandEvent += this.StopRequestPLCCommandEvent;

        // ViewModel更新
        for (var i = 0; i < this.TuningResults.Count; i++)
        {
            // Six flags, one per displayed step, are cleared so a new run starts blank; index i
            // holds the step whose number is i + 1.
            this.TuningResults[i] = false;
        }

        this.IsEnableReturnButton = true;
        OnPropertyChanged(() => IsEnableReturnButton);
        // Assigning items already raises collection change events; this extra notification
        // refreshes bindings to the property itself.
        OnPropertyChanged(() => this.TuningResults);
    }

    /// <summary>
    /// ページを閉じるときの処理
    /// </summary>
    /// <param name="closeReason"></param>
    /// <returns></returns>
    public override bool Closing(CloseReason closeReason = CloseReason.Succession)
    {
        // チューニング中は中止しない
        if (this.IsTuning)
        {
            // Returning true cancels the close while tuning runs. The handlers stay subscribed, so
            // progress and error events keep reaching this page.
            Application.Current.Dispatcher.Invoke(() =>
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgA7TuningNotCloseDialog, Application.Current.MainWindow);
            });
            return true;
        }

        // イベント解除
        this.TuningModel.ReceiveAdjustConditionsEvent -= this.ReceiveAdjustConditionsEvent;
        // Removal mirrors the five subscriptions in Shown; any handler missing here would keep
        // this page alive in the singleton model.
        this.TuningModel.CommandErrorAlertMessageEvent -= this.CommandErrorAlertMessageEvent;
        this.TuningModel.StopTuningForUserCancelEvent -= this.StopTuningForUserCancelEvent;
        this.TuningModel.MoveRequestPLCCommandEvent -= this.MoveRequestPLCCommandEvent;
        this.TuningModel.StopRequestPLCCommandEvent -= this.StopRequestPLCCommandEvent;

        // The base result is ignored; false lets the close go ahead.
        base.Closing(closeReason);

        return false;
    }

    /// <summary>
    /// 警告画面が表示されている間画面操作を実行して良いか判定
    /// </summary>
    public override void CallbackHasAlarm()
    {
        // タスク中断時は、コマンド送信を行わず処理を終了する
        this.TuningModel.StopTuning(A7TuningStatus.Stop);

        // StopTuning has already ended the run with Stop status. The dialog is then closed before
        // the alarm dialog is shown, both inside one UI-thread call.
        Application.Current.Dispatcher.Invoke(() =>
        {
            // チューニングダイアログを閉じる
            this.CloseA7TuningDialogEvent(this);

            ShowAlarmAndWarningDialog();
        });

        base.CallbackHasAlarm();
    }

    /// <summary>
    /// 開始ボタンが押された時
    /// </summary>
    private void ExecuteStartCommand()
    {
        // メーカモード以外で、チューニング開始前に固定値を設定
        if (!PanatermManager.Instance.IsMakerMode && !A7TuningModel.SendFixedValue(this.TuningModel.Target))
        {
            // If the fixed-value write fails, tuning never starts, IsTuningStarted stays unchanged
            // and the Return button remains enabled.
            Application.Current.Dispatcher.Invoke(() =>
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgErrorWriteParameter, Application.Current.MainWindow);
            });
            return;
        }

        // 標準チューニングが動いているフラグをオン
        IsTuningStarted = true;

        // 戻るボタンを押せないようにする
        this.IsEnableReturnButton = false;
        // Return stays disabled for the rest of this page's life until Shown enables it again.
        OnPropertyChanged(() => IsEnableReturnButton);

        // IsTuning and IsEnableStartButton are computed from the model, so they are re-notified
        // only after Start has changed its state.
        this.TuningModel.Start();

        OnPropertyChanged(() => this.IsTuning);
        OnPropertyChanged(() => this.IsEnableStartButton);
    }

    /// <summary>
    /// 中止ボタンが押された時
    /// </summary>
    private void ExecuteStopCommand()
    {
        // Stop only asks the model to stop; completion and cleanup arrive later through the
        // model's events.
        this.TuningModel.Stop();
        OnPropertyChanged(() => this.IsTuning);
    }

    /// <summary>
    /// 戻るボタンが押された時
    /// </summary>
    private void ExecuteReturnCommand()
    {
        // The ?. call makes an unset callback a no-op.
        this.MoveSettingPageEvent?.Invoke(this);
    }

    /// <summary>
    /// PLCコマンド要求イベント
    /// </summary>
    /// <param name="sender"></param>
    private void MoveRequestPLCCommandEvent(object sender)
    {
        // Invoke waits for the UI-thread call to return, so Next is called only after the message
        // call completes.
        Application.Current.Dispatcher.Invoke(() =>
        {
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgMoveRequestPlcCommand, Application.Current.MainWindow);
        });
        this.TuningModel.Next();
    }

    /// <summary>
    /// PLC待機コマンド要求イベント
    /// </summary>
    /// <param name="sender"></param>
    private void StopRequestPLCCommandEvent(object sender)
    {
        // Same pattern as the move request: message first on the UI thread, then Next.
        Application.Current.Dispatcher.Invoke(() =>
        {
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgStopRequestPlcCommand, Application.Current.MainWindow);
        });
        this.TuningModel.Next();
    }

    /// <summary>
    /// ユーザーキャンセルに伴うタスク中断イベント
    /// </summary>
    /// <param name="sender"></param>
    private void StopTuningForUserCancelEvent(object sender)
    {
        // メッセージ出して閉じる
        Application.Current.Dispatcher.Invoke(() =>
        {
            // The message is shown before the dialog is closed, so the user sees why tuning ended.
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgStopTuningForUserCancel, Application.Current.MainWindow);
        });

        // チューニングダイアログを閉じる
        this.CloseA7TuningDialogEvent?.Invoke(this);
    }

    /// <summary>
    /// データ受信時にチューニングの進捗を表示する
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="step">受信したチューニングの進捗番号</param>
    /// <param name="result">受信したチューニング結果</param>
    private void ReceiveAdjustConditionsEvent(object sender, A7TuningStatus step, bool result)
    {
        // Both flags are refreshed on every report, including failed ones, because they read live
        // model and device state.
        OnPropertyChanged(() => IsWaitingTrigger);
        OnPropertyChanged(() => IsStep4Phase2Running);

        // A false result changes no step flag and skips the completion check, so a failed Step6_2
        // never completes tuning.
        if (!result)
        {
            return;
        }

        // ステップの進捗状況を更新する
        if (((int)step >= 1 && (int)step <= this.TuningResults.Count()))
        {
            // Step values 1 to 6 map to indices 0 to 5. For example, a step whose int value is 3
            // sets TuningResults[2]. Values outside 1..Count, such as 0 or 7, update no flag but
            // still reach the checks below.
            this.TuningResults[(int)step - 1] = result;
        }
        OnPropertyChanged(() => IsTuning);

        // ステップ6-2が完了した場合チューニング完了
        if (step == A7TuningStatus.Step6_2)
        {
            // Step6_2 is the final step. Its setter calls EnableNextCommandEvent first, and the
            // finished message is shown afterwards.
            this.IsTuningCompleted = true;
            Application.Current.Dispatcher.Invoke(() =>
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgTuningFinished, Application.Current.MainWindow);
            });
        }
    }

    /// <summary>
    /// コマンド送信時の異常検知時の処理
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="alert"></param>
    private void CommandErrorAlertMessageEvent(object sender, short alert)
    {
        // Zero carries no alarm detail; here the close callback runs inside the same UI-thread
        // call, after the message.
        if (alert == 0)
        {
            // アラーム情報なしの場合は内部アラームなので下記メッセージを表示する
            OnPropertyChanged(() => IsTuning);

            Application.Current.Dispatcher.Invoke(() =>
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgStopA7TuningForConnectError, Application.Current.MainWindow);
                this.CloseA7TuningDialogEvent?.Invoke(this);
            });
        }

        else
        {
            // アラーム情報ありの場合は異常検知アラートID、詳細を表示する
            var alertDetail = string.Format(Properties.Resources.MsgA7TuningAlret, alert);

            // モデル取得
            if (A7TuningModel.Instance.Target != null)
            {
                // The lookup runs only when a target device is set. A null list keeps the default
                // text without logging.
                var tuningErrors = PanatermManager.Instance.GetOneMinuteTuningErrors();
                if (tuningErrors != null)
                {
                    // Only the first entry with a matching Id is used.
                    var tuningErrorEntity = tuningErrors.Where(a => a.Id == alert).FirstOrDefault();
                    if (tuningErrorEntity != null)
                    {
                        alertDetail = tuningErrorEntity.Detail;
                    }
                    else
                    {
                        P7Log.Print(P7LogTypes.Abnormal, $"ID:{alert}がDBに未定義", stackLevel: 1);
                    }
                }
            }

            Application.Current.Dispatcher.Invoke(() =>
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, alertDetail, Application.Current.MainWindow);
            });

            OnPropertyChanged(() => IsTuning);
            // In this branch the close callback runs on the calling thread, outside
            // Dispatcher.Invoke, after the message has been shown.
            this.CloseA7TuningDialogEvent(this);
        }
    }
    #endregion

    #region Fields
    /// <summary>
    /// Backing field for IsTuningCompleted; false until Step6_2 reports success.
    /// </summary>
    private bool isTuningCompleted;
    #endregion
}
}
