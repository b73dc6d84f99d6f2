/*
 * Shows the results of a finished standard tuning run and decides how the tuning dialog closes. On
 * Shown it has the A7TuningModel singleton load result parameters and wave and FFT data, warns
 * when data is missing, scales one wave-graph Y axis from positioning accuracy and may show a
 * guidance message. Closing runs ConfirmCloseDialog once, which asks whether to write the tuned
 * parameters to EEPROM, reset them, close without change or cancel. The confirmedDialogClose flag
 * keeps those questions from being asked again once answered. Tab clicks switch between the
 * measurement and frequency views, and Save writes the result to an .omt7 file on a background
 * task.
 */
namespace SampleProject.ViewModel.A7StandardTuning
{
#region 

using System;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using OxyPlot;
using OxyPlot.Axes;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.WaveGraphic;
using Application = System.Windows.Application;

#endregion
  
/// <summary>
/// 標準チューニング3ページ
/// </summary>
public class AutoAdjustmentA7Step3PageVm : A7StepPageVmBase
{
    #region Constructors

    /// <summary>
    /// デフォルトコンストラクタ
    /// </summary>
    public AutoAdjustmentA7Step3PageVm()
    {
        // コマンド作成
        this.TabClickCommand = new DelegateCommand(this.ExecuteTabClickCommand);

        // サムネイル表示グラフ作成
        this.WaveGraphVm = new WaveGraphVm(WaveGraphCoreVm.WaveGraphMode.Standard)
        {
            IsExpandGraphDisplaySetting = false,
        };

        // As with the wave graph, the frequency graph's display-setting panel starts collapsed.
        this.FrequencyGraph = new FrequencyCharacteristicGraphVm(false, false)
        {
            IsExpandFrequencyDisplaySetting = false,
        };
    }

    #endregion

    #region Properties

    /// <summary>
    /// 左半分の幅
    /// </summary>
    public GridLength GridColWidthLeft
    {
        get => this.gridColWidthLeft;
        set
        {
            this.gridColWidthLeft = value;
            this.OnPropertyChanged(() => this.GridColWidthLeft);
        }
    }

    /// <summary>
    /// 現在表示しているページ
    /// </summary>
    public A7GainTuningPageTypes CurrentTabType
    {
        get => this.currentTabType;
        set
        {
            this.currentTabType = value;
            this.OnPropertyChanged(() => this.CurrentTabType);
            // Every tab assignment, even one to the same value, also makes the frequency graph
            // refresh its bound properties.
            this.FrequencyGraph.UpdateProperty();
        }
    }

    /// <summary>
    /// チューニング実行結果
    /// </summary>
    public A7TuningResult Result => A7TuningModel.Instance.Result;

    /// <summary>
    /// アップコン有効無効状態
    /// </summary>
    public bool UseUpperController => A7TuningModel.Instance.Pref.UseUpperController;

    /// <summary>
    /// 波形グラフ部VM を取得する
    /// </summary>
    public WaveGraphVm WaveGraphVm { get; set; }

    /// <summary>
    /// 周波数特性グラフVMの取得
    /// </summary>
    public FrequencyCharacteristicGraphVm FrequencyGraph { get; set; }

    /// <summary>
    /// ページ切り替えコマンド
    /// </summary>
    public DelegateCommand TabClickCommand { get; private set; }

    /// <summary>
    /// 計測日時
    /// </summary>
    public string MesurementDateStr => DateTimeHelper.GetDateTimeFormat(this.Result.MesurementDate, TimeUnitFormats.S);

    #endregion

    #region Methods

    /// <summary>
    /// ページを表示したときの処理
    /// </summary>
    public override void Shown()
    {
        // Both graphs are shown here, before the model loads result data, and again after the data
        // load and error checks below.
        this.WaveGraphVm.Shown();
        this.FrequencyGraph.Shown();

        // チューニングパラメータを取得＆波形データ、FFTデータ取得
        var tuningModel = A7TuningModel.Instance;
        // SetResultParams then SetResultData fill A7TuningModel.Instance.Result, which Result and
        // MesurementDateStr read, so the notifications must come after both calls.
        tuningModel.SetResultParams();
        tuningModel.SetResultData();

        // プロパティ変更を伝える
        OnPropertyChanged(() => this.Result);
        OnPropertyChanged(() => this.MesurementDateStr);

        // データ取得に失敗した結果「次へ」ボタンを押下できないため完了時エラーの表示行う
        string errorMessage = string.Empty;
        bool ngResult = false;

        // Missing wave data always counts as a failure.
        if (A7TuningModel.Instance.Result.ResultWaveGraphicData == null)
        {
            errorMessage = Properties.Resources.MsgA7TuningFauledGetWaveGraphicData;
            ngResult = true;
        }

        // FFT data is needed only when RTAT, load change restraint or notch filter is enabled.
        // With none of them set, a null ResultFrequencyData is accepted.
        bool hasGraphic = A7TuningModel.Instance.Pref.IsRTAT || A7TuningModel.Instance.Pref.IsLoadChangeRestraint || A7TuningModel.Instance.Pref.IsNotchFilter;
        if (A7TuningModel.Instance.Result.ResultFrequencyData == null && hasGraphic)
        {
            // 波形のメッセージがあるか判定して改行を入れる
            if (ngResult)
            {
                // When both are missing, one dialog shows both texts on separate lines: the wave
                // message, a newline, then the FFT message.
                errorMessage += "\n" + Properties.Resources.MsgA7TuningFauledGetFftData;
            }
            else
            {
                errorMessage = Properties.Resources.MsgA7TuningFauledGetFftData;
            }
            ngResult = true;
        }

        if (ngResult)
        {
            // A single dialog reports every failure; the page still finishes its setup afterwards.
            Application.Current.Dispatcher.Invoke(() =>
            {
                // エラーメッセージ表示
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, errorMessage, Application.Current.MainWindow);
            });
        }

        this.WaveGraphVm.Shown();
        this.FrequencyGraph.Shown();
        // The axis at index 3 is scaled only if the graph has one; otherwise the scaling is
        // skipped.
        var axisManual = this.WaveGraphVm.WaveGraph.PlotData.GetAxisY(3);

        if (axisManual != null)
        {
            var accuracy = this.Result.Datas.PositioningAccuracy;
            double max = 0;
            double min = 0;

            // The range is plus or minus five times the accuracy, with 0 mapped to plus or minus
            // 5. For example, an accuracy of 2 gives max 10, min -10 and a MajorStep of 2.
            if (accuracy == 0)
            {
                max = 5;
                min = -5;
            }
            else
            {
                max = accuracy * 5;
                min = -accuracy * 5;
            }

            // The range is recorded in the graph's range info and also set directly on the axis.
            this.WaveGraphVm.WaveGraph.SetAxisRangeInfo(axisManual, false, max, min);

            axisManual.Maximum = max;
            axisManual.Minimum = min;

            // 目盛幅 = (上限値 - 下限値) / 10
            axisManual.MajorStep = (max - min) / 10;
        }

        // レンジを戻す
        this.WaveGraphVm.WaveGraph.PlotData.ZoomAndPanReset();

        // Runs last, after the data and axis setup.
        this.ShowGuidanceMessage();
    }

    /// <summary>
    /// ページを閉じるときの処理
    /// </summary>
    /// <param name="closeReason"></param>
    /// <returns></returns>
    public override bool Closing(CloseReason closeReason = CloseReason.Succession)
    {
        // 閉じる前に確認ダイアログを表示
        if (!this.confirmedDialogClose)
        {
            // When the user cancels or a reset fails, returning true keeps the page open.
            // confirmedDialogClose stays false, so the next close attempt asks again.
            if (!this.ConfirmCloseDialog())
            {
                return true;
            }
        }

        // 波形グラフを停止する
        this.WaveGraphVm.Closing(CloseReason.Succession);

        // The wave graph is closed before the base close logic runs.
        base.Closing(closeReason);

        return false;
    }

    /// <summary>
    /// ダイアログが閉じる前の確認
    /// </summary>
    /// <returns></returns>
    public override bool ConfirmCloseDialog()
    {
        // Cancel, or a failed reset, returns false. All other choices fall through and set
        // confirmedDialogClose.
        CloseProcess closeProcess = this.SelectCloseProcess();

        // 選択された処理で分岐
        switch (closeProcess)
        {
            // The RAM write comes first, then WriteEEPROMCommand. That method is async void, so
            // this method returns true before the EEPROM write has finished.
            case CloseProcess.WriteRom:

                // ①アンプにコマンドを送信して値を反映させる。
                A7TuningModel.Instance.Target!.WriteParameterToRAM(0, 2, 0, false);

                // ②RAMに書き込んだ値をEEPROMに書き込む。
                this.WriteEEPROMCommand();

                break;
            case CloseProcess.Reset:

                // パラメータをリセットに失敗したらダイアログを閉じずパネルに戻る
                if (!this.ResetParams())
                {
                    // Returning false keeps the dialog open after a failed reset.
                    return false;
                }

                break;
            case CloseProcess.Cancel:
                return false;
            case CloseProcess.None:
                // None closes without writing or resetting anything.
                break;
        }

        // 実行検知
        this.confirmedDialogClose = true;

        // Once set, Closing skips the questions on every later call.
        return true;
    }

    /// <summary>
    /// [ファイル]-[保存]が押されたら
    /// </summary>
    public void Save()
    {
        // FileSave is async void, so Save returns before the file is written.
        this.FileSave();
    }

    /// <summary>
    /// ファイル保存メソッド
    /// </summary>
    public async void FileSave()
    {
        // ファイル名生成
        string s = string.Empty;

        //[xxxxxxxxxxxxxxxxx]_軸[x].omt7
        string customFileName = this.Result.MesurementDate.ToString("yyyyMMddHHmmssfff");
        // s is empty, so Path.Combine yields just the file name: a 17-digit yyyyMMddHHmmssfff
        // timestamp, the Axis resource text, SequenceNo and .omt7.
        string initFileName = Path.Combine(s, $"{customFileName}{Properties.Resources.Axis}{A7TuningModel.Instance.Target!.SequenceNo}.omt7");

        var filepath = this.GetSaveFilePath(string.Empty, initFileName, Properties.Resources.FileFilter_omt7, false);

        // An empty path means no file was chosen; it is logged and nothing is written.
        if (filepath.Equals(string.Empty))
        {
            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:名前を付けて保存終了(ファイル名未指定・キャンセル)", stackLevel: 1);
            return;
        }

        Exception writeException = null;
        string ngFilePath = string.Empty;

        // スプラッシュ表示
        this.ShowSplash(Properties.Resources.MsgSavingToFile, null);

        // SaveOmt7 runs off the UI thread. It returns the exception or null and reports the
        // failing path through ngFilePath.
        await Task.Run(() =>
        {
            writeException = A7TuningModel.SaveOmt7(A7TuningModel.Instance.Target, filepath, this.Result, this.FrequencyGraph, out ngFilePath);
        });

        // スプラッシュ非表示
        this.CloseSplash();

        // The error is shown only after the splash has been closed.
        if (writeException != null)
        {
            this.ShowWriteFileErrorMessage(writeException, ngFilePath);
        }
    }

    /// <summary>
    /// タグ押下
    /// </summary>
    /// <param name="sender">コマンド保持側</param>
    private void ExecuteTabClickCommand(object sender)
    {
        // Clicking the tab that is already current reassigns the same value, which re-notifies and
        // refreshes the frequency graph, and returns without closing any dialogs. Other sender
        // values fall through to the switch below.
        switch ((A7GainTuningPageTypes)sender)
        {
            case A7GainTuningPageTypes.Measurement:
                if (this.CurrentTabType == A7GainTuningPageTypes.Measurement)
                {
                    this.CurrentTabType = this.currentTabType;
                    return;
                }

                break;
            case A7GainTuningPageTypes.FrequencyCharacteristic:
                if (this.CurrentTabType == A7GainTuningPageTypes.FrequencyCharacteristic)
                {
                    this.CurrentTabType = this.currentTabType;
                    return;
                }

                break;
        }

        // Before switching tabs, the parameter-compare dialogs and the stabilization-time dialog
        // are closed.
        this.FrequencyGraph.CloseParameterCompareDialog();
        this.WaveGraphVm.CloseSettingStabilizationTimeDialog();
        this.WaveGraphVm.CloseParameterCompareDialog();

        // Right after this assignment, the wave graph's IsDisplayed is set true only for the
        // Measurement tab.
        this.CurrentTabType = (A7GainTuningPageTypes)sender;

        // タブの変え方によっては表示が上手くいかないので、ここで制御
        this.WaveGraphVm.IsDisplayed = this.CurrentTabType == A7GainTuningPageTypes.Measurement;
    }

    /// <summary>
    /// EEPROM書き込みコマンド
    /// </summary>
    private async void WriteEEPROMCommand()
    {
        // Kept in a local so polling is turned off and back on for the same device even if Target
        // changes meanwhile.
        var amp = A7TuningModel.Instance.Target;

        // ログ
        P7Log.Print(P7LogTypes.Normal, "EEPROM書き込み開始", stackLevel: 1);

        //ローディングスプラッシュ表示
        this.ShowSplash(Properties.Resources.MsgWritingEeprom, null);

        // ユーザモードからチューニングをしていたら、機能Gの通信をOffに設定し、バックグラウンド処理を止める
        PanatermManager.Instance.ChangeConnectionPolling(amp, false);

        // バックグラウンド処理で、通信料アップに繋がるため、タスクを切り替える
        var ngResult = await Task.Run<bool>(() =>
           {
               /* 書込み開始から設定完了が返信されるまでの時間を計算し、短ければ一定の時間スプラッシュを維持する。*/
               var startTime = DateTime.Now;

               var isOkResult = true;
               // Maker mode selects Maker_RomOnlyUserAndSystem; any other mode writes with
               // RomOnly.
               if (!amp!.WriteParameterToROMAll(PanatermManager.Instance.IsMakerMode ? WriteMode.Maker_RomOnlyUserAndSystem : WriteMode.RomOnly))
               {
                   isOkResult = false;
               }

               /* 書込み開始から設定完了が返信されるまでの時間を計算し、短ければ一定の時間スプラッシュを維持する。*/
               var endTime = DateTime.Now;
               var time = endTime - startTime;
               // Keeps the splash up for at least MinShowLoadSplashTime. For example, a 120 ms
               // write sleeps 380 ms on the worker thread, so the UI is not blocked.
               if (time.TotalMilliseconds < MinShowLoadSplashTime)
               {
                   System.Threading.Thread.Sleep(MinShowLoadSplashTime - (int)time.TotalMilliseconds);
               }

               // The value is inverted here, so ngResult is true when the ROM write failed.
               return !isOkResult;
           });

        // ユーザーモードからチューニングしていたら、機能Gの通信設定をOnに設定し、バックグラウンド処理を再開する
        PanatermManager.Instance.ChangeConnectionPolling(amp, true);

        //スプラッシュを閉じる
        this.CloseSplash();

        if (ngResult)
        {
            var ampInfo = string.Empty;
            // The message names the device as series (nickname), with unknown-model text filling
            // in an empty series name.
            var productNo = SeriesInfo.Instance.GetSeriesName(amp.ProductNo);
            if (string.IsNullOrEmpty(productNo))
            {
                productNo = Properties.Resources.ModelNameUnknown;
            }

            if (string.IsNullOrEmpty(amp.NickName))
            {
                // An empty nickname is replaced on the amp object itself, not just in the message.
                amp.NickName += Properties.Resources.ModelNameUnknown;
            }

            ampInfo = ampInfo + productNo + "(" + amp.NickName + ")";
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, string.Format(Properties.Resources.MsgErrorWriteEEPROM, ampInfo), Application.Current.MainWindow);
        }

        // ログ
        P7Log.Print(P7LogTypes.Normal, "EEPROM書き込み終了", stackLevel: 1);
    }

    /// <summary>
    /// チューニング完了後、ガイダンスメッセージを表示
    /// </summary>
    private void ShowGuidanceMessage()
    {
        // InvokeAsync queues the message without waiting, so Shown returns before the dialog is
        // shown.
        if (!A7TuningModel.Instance.Pref.IsEnableFitGain)
        {
            Application.Current.Dispatcher.InvokeAsync(() => { MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgFreedomControl, Application.Current.MainWindow); });
        }
    }

    /// <summary>
    /// パラメータをリセットする
    /// </summary>
    /// <returns>リセットに成功したかどうか</returns>
    private bool ResetParams()
    {
        // isResetSuccess is true when the reset succeeded, and that value is passed
        // back as the result.
        bool isResetSuccess = A7TuningModel.Instance.ResetDiffParams();
        // On failure the user is told here; ConfirmCloseDialog then keeps the dialog open.
        if (!isResetSuccess)
        {
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Properties.Resources.MsgErrorWriteRam, Application.Current.MainWindow);
        }

        return isResetSuccess;
    }

    /// <summary>
    /// 閉じる操作を選択
    /// </summary>
    /// <returns></returns>
    private CloseProcess SelectCloseProcess()
    {
        // First question: Yes selects the EEPROM write, Cancel or a closed box cancels, and No
        // moves on to the reset question.
        var result = MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNoCancel, Properties.Resources.MsgConfirmEndA7TuningAndWriteEeprom, Application.Current.MainWindow);
        if (result == MessageBoxResult.Cancel || result == MessageBoxResult.None)
        {
            return CloseProcess.Cancel;
        }

        if (result == MessageBoxResult.Yes)
        {
            return CloseProcess.WriteRom;
        }

        // 標準チューニングの結果を反映させるか確認
        var buttonLabels = new[] { string.Empty, string.Empty, string.Empty };
        // Second question: Yes selects Reset, No closes without changes, and Cancel or a closed
        // box cancels.
        result = MessageDialog.ShowDialogEx(MessageDialog.MessageTypes.YesNoCancel, Properties.Resources.MsgOmtResetParam, Application.Current.MainWindow, buttonLabels, MessageDialog.MessageBoxIcon.QuestToResetParam);
        if (result == MessageBoxResult.Cancel || result == MessageBoxResult.None)
        {
            return CloseProcess.Cancel;
        }

        if (result == MessageBoxResult.Yes)
        {
            return CloseProcess.Reset;
        }

        return CloseProcess.None;
    }

    #endregion

    #region CloseDialogProcesses - enum

    /// <summary>
    /// ダイアログを閉じる際の処理
    /// </summary>
    private enum CloseProcess
    {
        /// <summary>
        /// キャンセル
        /// </summary>
        Cancel = 0,

        /// <summary>
        /// ROM書き込み
        /// </summary>
        WriteRom = 1,

        /// <summary>
        /// パラメータをリセット
        /// </summary>
        Reset = 2,

        /// <summary>
        /// 何もせず閉じる
        /// </summary>
        None = 3,
    }
    #endregion

    #region Fields

    /// <summary>
    /// EEPROM書き込み時に最低表示させる時間(ms)
    /// </summary>
    private const int MinShowLoadSplashTime = 500;

    /// <summary>
    /// 現在表示しているページ
    /// </summary>
    private A7GainTuningPageTypes currentTabType;

    /// <summary>
    /// ダイアログの確認が行われて閉じる処理を実行できるか
    /// </summary>
    private bool confirmedDialogClose = false;

    /// <summary>
    /// 左半分の幅
    /// </summary>
    private GridLength gridColWidthLeft = GridLength.Auto;
    #endregion
}
}
