/*
 * Runs a confirmation dialog that writes differing servo-amplifier parameters to the first axis of
 * a ServoAmp and then handles any reboot those parameters call for. One public constructor takes
 * parameter ids and writes to RAM only, optionally using the AI-tuning sequence; the other takes
 * ready-made DifferenceParameter objects and writes RAM and ROM together. Both constructors use
 * each parameter's RebootAttribute to record whether a Config command or a power cycle is needed.
 * On confirmation, DecisionCommandExecute runs the write on a worker thread behind a splash, shows
 * any error, may offer an EEPROM write, then runs Config or asks for a power cycle. It sets
 * ResultValue to true only when it reaches the end without closing early.
 */
using SampleProject.Drivers.PANATERM7;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.ParameterSettings;

using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using SampleProject.Model.AITuning;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using System.Threading;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    public class WriteParamDialogVm : DialogVmBase
    {
        /// <summary>
        /// Lower bound, in milliseconds, on how long the write and reboot splashes stay up; shorter
        /// operations sleep on their worker thread for the rest of this time.
        /// </summary>
        private const int MinSplashTime = 500;

        /// <summary>
        /// Id-based entry point. isNeedWriteRom is false, so the write goes to RAM only and the
        /// EEPROM prompt in DecisionCommandExecute can appear. isAITuningSetting selects the staged
        /// AI-tuning write instead of one plain write.
        /// </summary>
        public WriteParamDialogVm(ServoAmp amp, IEnumerable<int> diffIdList, bool isAITuningSetting = false)
            : this(amp)
        {
            this.isNeedWriteRom = false;
            this.IsAITuningSetting = isAITuningSetting;

            // Only the first child axis is searched for parameters.
            var motor = amp.Childs[0];
            foreach (var id in diffIdList)
            {
                // Each id is looked up in both the display and the setting lists, and the pair is
                // stored with an empty string as the third argument.
                var paramDisp = motor.DisplayParameters.Find(a => a.Id == id);
                var paramSetting = motor.SettingParameters.Find(a => a.Id == id);

                this.DifferenceParams.Add(new DifferenceParameter(paramDisp, paramSetting, string.Empty));

                // Config and Reset flags accumulate across all ids: one parameter of either kind
                // is enough to trigger the reboot handling later.
                switch (paramDisp.RebootAttribute)
                {
                    case RebootAttribute.Config:
                        this.isNeedConfig = true;
                        break;
                    case RebootAttribute.Reset:
                        this.isNeedReset = true;
                        break;
                }
            }
        }

        /// <summary>
        /// 相違パラメータ一覧
        /// </summary>
        public List<DifferenceParameter> DifferenceParams { get; } = new List<DifferenceParameter>();



        /// <summary>
        /// DifferenceParameter-based entry point. isNeedWriteRom is true, so the write goes to RAM
        /// and ROM at once and the later EEPROM confirmation is skipped.
        /// </summary>
        public WriteParamDialogVm(ServoAmp amp, IEnumerable<DifferenceParameter> diffParams)
            : this(amp)
        {
            this.isNeedWriteRom = true;

            // Replaces the list made by the property initializer with a copy of the supplied
            // sequence; a get-only auto-property may be assigned here because this is a
            // constructor.
            this.DifferenceParams = new List<DifferenceParameter>(diffParams);

            var motor = amp.Childs[0];
            foreach (var diffParam in diffParams)
            {
                var paramDisp = motor.DisplayParameters.Find(a => a.Id == diffParam.Id);

                // Parameters missing from the first axis's display list add no reboot flag, but
                // they stay in DifferenceParams.
                if (paramDisp == null)
                {
                    continue;
                }

                switch (paramDisp.RebootAttribute)
                {
                    case RebootAttribute.Config:
                        this.isNeedConfig = true;
                        break;
                    case RebootAttribute.Reset:
                        this.isNeedReset = true;
                        break;
                }
            }
        }


        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp">アンプ</param>
        private WriteParamDialogVm(ServoAmp amp)
        {
            // Both public constructors chain here, so the commands and the amp field are set
            // before either one fills DifferenceParams or the flags.
            this.DecisionCommand = new DelegateCommand(this.DecisionCommandExecute);
            this.CancelCommand = new DelegateCommand(this.CancelCommandExecute);

            this.amp = amp;
        }

        /// <summary>
        /// タイトルバー
        /// </summary>
        public string Title
        {
            get
            {
                return Resources.TitleParameterWriteDialog;
            }
        }

        /// <summary>
        /// Set to true when the AI-tuning path finds that a power cycle is required: either the
        /// Pr2.22 check fails, or the written parameters carry the Reset attribute. The dialog is
        /// then closed through the cancel path.
        /// </summary>
        public bool IsAiParamNeedReset { get; private set; }

        /// <summary>
        /// Read-only flags fixed by the constructors. Config takes precedence over Reset when the
        /// reboot step runs.
        /// </summary>
        private readonly bool isNeedConfig = false;
        private readonly bool isNeedReset = false;
        private readonly bool isNeedWriteRom = false;

        /// <summary>
        /// 決定ボタン使用可否を返す
        /// </summary>
        public bool IsEnableConfirm
        {
            get
            {
                // With nothing to write, the confirm button stays disabled.
                if (this.DifferenceParams.Count == 0)
                {
                    return false;
                }

                return true;
            }
        }

        /// <summary>
        /// 決定Command
        /// </summary>
        public DelegateCommand DecisionCommand { get; }

        /// <summary>
        /// 取消Command
        /// </summary>
        public DelegateCommand CancelCommand { get; }

        public bool IsAITuningSetting { get; private set; }

        /// <summary>
        /// ダイアログのShownイベントをここに記載。
        /// </summary>
        public override void Shown()
        {
            // Clears the result on each showing and raises PropertyChanged for IsEnableConfirm, so
            // the button state reflects the list filled in the constructor.
            this.ResultValue = false;
            this.OnPropertyChanged(() => this.IsEnableConfirm);
        }

        /// <summary>
        /// ServoAmp
        /// </summary>
        private ServoAmp amp = null;

        /// <summary>
        /// 決定問合せのイベントハンドラ
        /// </summary>
        /// <param name="obj">未使用</param>
        private async void DecisionCommandExecute(object obj)
        {
            // The currently active window becomes the owner of every message box and nested dialog
            // this handler shows.
            Window window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
            ShowSplash(Resources.MsgParameterWriting, null);

            // Only the AI-tuning path can assign this, through the out parameter captured by the
            // lambda; the plain path leaves it empty.
            string abortMessage = string.Empty;
            //パラメータ書き込み
            ParameterWriteResult ret = await Task.Run(() =>
            {
                // Both branches run on the worker thread, so the Thread.Sleep calls inside them do
                // not block the UI thread.
                if (!IsAITuningSetting)
                    return this.WriteDiffParameters(this.amp, DifferenceParams,
                        isNeedWriteRom ? WriteMode.RamAndRom : WriteMode.RamOnly);
                else
                    return this.ParameterWriteForAITuningSetting(out abortMessage);
            });

            CloseSplash();

            // A non-empty abortMessage is set only together with IsAiParamNeedReset = true, and
            // only on the AI path. So after the message the handler closes through cancel, and
            // ResultValue is not set to true.
            if (abortMessage != string.Empty)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, abortMessage, window,
                    MessageDialog.DefaultButton.Button1, Resources.TitleError);
                if (IsAITuningSetting && IsAiParamNeedReset)
                {
                    this.CancelCommandExecute(null);
                    return;
                }
            }

            // Any other failure shows a message matched to the result code and closes the dialog
            // without a positive result.
            if (ret != ParameterWriteResult.Ok)
            {
                this.ShowWriteError(ret, window);
                this.CloseDialogWindow(this);
                return;
            }

            //パラメータ単体を書き込む場合≒RAM&ROM書きを指定しない場合
            if (!isNeedWriteRom)
            {
                // Only when a written parameter needs Config or Reset does the RAM-only path ask
                // whether to save to EEPROM as well. Declining, or an EEPROM dialog that does not
                // end OK, closes the dialog without a positive result.
                if (isNeedConfig || isNeedReset)
                {
                    if (MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.OKCancel,
                            Resources.MsgConfirmWriteEprom,
                            window
                        ) == MessageBoxResult.OK)
                    {
                        // The nested EEPROM dialog can only be opened through the active window's
                        // DialogWindowVm; without one, the dialog closes.
                        var dialog = window.DataContext as DialogWindowVm;
                        if (dialog != null)
                        {
                            //Eepromへの書き込みを行う
                            var writeDialogVm = new WriteEepromDialogVm(amp,
                                PanatermManager.Instance.IsMakerMode
                                    ? ParameterWriteDialogVm.ParameterScope.All
                                    : ParameterWriteDialogVm.ParameterScope.User);

                            dialog.ShowDialogWindow(writeDialogVm);

                            //書き込みを行わなかったら
                            if (writeDialogVm.IsDialogOk != true)
                            {
                                this.CloseDialogWindow(this);
                                return;
                            }
                        }
                        else
                        {
                            this.CloseDialogWindow(this);
                            return;
                        }
                    }
                    else
                    {
                        this.CloseDialogWindow(this);
                        return;
                    }
                }
            }

            //Reboot処理
            if (isNeedConfig)
            {
                if (await ExecuteConfig(amp, window) == false)
                {
                    this.CloseDialogWindow(this);
                    return;
                }
            }
            else if (isNeedReset)
            {
                // A Reset-type parameter cannot be applied by software here, so the user is asked
                // to cycle the power. Outside AI tuning the flow still ends with ResultValue true.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK,
                    Resources.MsgNeedReintroductionPowerSupply,
                    window);

                if (IsAITuningSetting)
                {
                    IsAiParamNeedReset = true;
                    CancelCommandExecute(null);
                    return;
                }
            }

            // Reached only after the write succeeded and every confirmation or reboot step that
            // applied completed.
            this.ResultValue = true;

            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// AIゲイン同調パラメータ書込み
        /// </summary>
        private ParameterWriteResult ParameterWriteForAITuningSetting(out string abortMessage)
        {
            abortMessage = string.Empty;
            //RTATに関連するパラメータの書き込み処理
            var saveResult = RTATParametersWrite();
            // Each step is logged separately, so the log shows which stage of the sequence failed.
            if (saveResult != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal,
                    $"RTATに関連するパラメータの書き込み失敗 ret:{saveResult}");
                return saveResult;
            }

            //② Pr0.02 = 7の書き込み
            saveResult = this.RealtimeAutoTuningSettingWrite();
            if (saveResult != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal,
                    $"② Pr0.02 AT設定 = 7の書き込み失敗 ret:{saveResult}");
                return saveResult;
            }


            //②' RTATに関連しないパラメータの書き込み処理
            saveResult = this.NoRTATParametersWrite();
            if (saveResult != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal,
                    $"RTATに関連しないパラメータの書き込み失敗 ret:{saveResult}");
                return saveResult;
            }

            // ④ FF剛性の書き込み
            saveResult = RealtimeAutoGainTuningWrite(out abortMessage);
            if (saveResult != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal,
                    $"④ Pr0.28 FF剛性の書き込み失敗 ret:{saveResult}");
                return saveResult;
            }

            return saveResult;
        }

        /// <summary>
        /// RTATに関連するパラメータの書き込み処理
        /// </summary>
        private ParameterWriteResult RTATParametersWrite()
        {
            // Selects the differing parameters whose Id appears in
            // AITuningProgress.RTATParameterIds and writes them to RAM. An empty selection returns
            // Ok at once, without the minimum splash wait.
            var rtatParameters = DifferenceParams.Where(parameter =>
                AITuningProgress.RTATParameterIds.Contains(parameter.Id)).ToList();
            return this.WriteDiffParameters(amp, rtatParameters, WriteMode.RamOnly);
        }

        /// <summary>
        /// ② Pr0.02 = 7の書き込み
        /// </summary>
        private ParameterWriteResult RealtimeAutoTuningSettingWrite()
        {
            // Pr0.02 is found as group (Assrotment) 0, number 2 on the first axis. It is written
            // to RAM with the value 7 regardless of what DifferenceParams holds for it.
            var paramAt = amp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == 0 && p.No == 2);
            if (paramAt == null)
            {
                // A missing parameter is reported as ErrWriteRAM, so ShowWriteError shows the
                // partial-RAM-write message.
                P7Log.Print(P7LogTypes.Abnormal, "Pr0.02 AI設定のパラメータ設定が存在しない（通常ではありえない）");
                return ParameterWriteResult.ErrWriteRAM;
            }
            paramAt.Value = 7;
            return amp.WriteParameters(new List<Parameter> { paramAt }, WriteMode.RamOnly);
        }

        /// <summary>
        /// ②' RTATに関連しないパラメータの書き込み処理
        /// </summary>
        private ParameterWriteResult NoRTATParametersWrite()
        {
            // Everything not written by the two earlier steps: Pr0.02 is excluded because it was
            // set to 7 on its own, and RTAT ids were already written.
            var noRtatParameters = DifferenceParams.Where(parameter =>
                !(parameter.Assrotment == 0 && parameter.No == 2) &&
                !AITuningProgress.RTATParameterIds.Contains(parameter.Id)).ToList();
            return this.WriteDiffParameters(amp, noRtatParameters, WriteMode.RamOnly);
        }

        /// <summary>
        /// ④ Pr0.28 FF剛性の書き込み
        /// </summary>
        private ParameterWriteResult RealtimeAutoGainTuningWrite(out string abortMessage)
        {
            // Checks whether a change to Pr0.28 changes the read-back Pr2.22. It reads Pr2.22 and
            // Pr0.28, writes a temporary Pr0.28 value, waits 2 s, reads Pr2.22 again, and restores
            // the original Pr0.28 only if Pr2.22 changed.
            abortMessage = string.Empty;
            // 振動抑制フィルタの変更確認手法として、FF剛性を変更して、指令スムージングの値が変わるかで確認してみる

            var paramSmF1 = this.amp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == 2 && p.No == 22);
            if (paramSmF1 == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, " Pr2.22 指令スムージングフィルタ設定が存在しない（通常ではありえない）");
                return ParameterWriteResult.ErrWriteRAM;
            }

            // This first read is the baseline, kept in before_smf1_value; oldSmF1 is reused later
            // for the second read.
            if (!amp.ReadParameter(paramSmF1, out var oldSmF1))
            {
                P7Log.Print(P7LogTypes.Abnormal, " Pr2.22 指令スムージングフィルタの取得に失敗しました");
                return ParameterWriteResult.ErrWriteRAM;
            }

            var before_smf1_value = oldSmF1;

            var paramFF = this.amp.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == 0 && p.No == 28);
            if (paramFF == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "Pr0.28 FF剛性設定が存在しない（通常ではありえない）");
                return ParameterWriteResult.ErrWriteRAM;
            }
            if (!amp.ReadParameter(paramFF, out var oldFF))
            {
                P7Log.Print(P7LogTypes.Abnormal, " Pr0.28 FF剛性の取得に失敗しました");
                return ParameterWriteResult.ErrWriteRAM;
            }

            // Keeps the original FF value so it can be written back after the check.
            var newFFValue = oldFF;

            // The temporary value always differs from the original: an original of 10 or 20 gives
            // 21, and an original of 35 gives 20.
            paramFF.Value = (oldFF <= 20) ? 21 : 20;

            var ret = amp.WriteParameters(new List<Parameter>() { paramFF }, WriteMode.RamOnly);
            if (ret != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal, $"Pr0.28 FF剛性の書き込み失敗(調整初期値に戻す) ret:{ret}");
                return ret;
            }

            // Blocks the worker thread for two seconds before Pr2.22 is read again.
            Thread.Sleep(2000);

            if (!amp.ReadParameter(paramSmF1, out oldSmF1))
            {
                P7Log.Print(P7LogTypes.Abnormal, " Pr2.22 指令スムージングフィルタの取得に失敗しました");
                return ParameterWriteResult.ErrWriteRAM;
            }

            // An unchanged Pr2.22 sets the power-cycle message and IsAiParamNeedReset and returns
            // ErrWriteRAM. This return comes before the restore step, so Pr0.28 keeps the
            // temporary value.
            if (before_smf1_value == oldSmF1)
            {
                abortMessage = Resources.MsgNeedReintroductionPowerSupply;
                IsAiParamNeedReset = true;
                return ParameterWriteResult.ErrWriteRAM;
            }

            // Pr2.22 changed, so the original FF stiffness is written back to RAM.
            paramFF.Value = newFFValue;
            ret = amp.WriteParameters(new List<Parameter>() { paramFF }, WriteMode.RamOnly);
            if (ret != ParameterWriteResult.Ok)
            {
                P7Log.Print(P7LogTypes.Abnormal, $"Pr0.28 FF剛性の書き込み失敗(調整初期値に戻す) ret:{ret}");
                return ret;
            }

            return ret;
        }

        /// <summary>
        /// 取消問合せのイベントハンドラ
        /// </summary>
        /// <param name="obj">未使用</param>
        private void CancelCommandExecute(object obj)
        {
            // Closes without touching ResultValue. The AI-tuning path also calls this to close
            // after a power-cycle notice.
            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// 差分パラメータ書込み処理
        /// </summary>
        /// <param name="targetAmp">書き込み対象のサーボアンプ</param>
        /// <param name="differenceParameters">差分パラメータリスト</param>
        /// <param name="writeMode">書込みモード</param>
        /// <returns>処理結果</returns>
        private ParameterWriteResult WriteDiffParameters(ServoAmp targetAmp,
            List<DifferenceParameter> differenceParameters, WriteMode writeMode)
        {
            // An empty list returns Ok without contacting the amplifier and without the
            // minimum-time wait.
            if (differenceParameters.Count == 0)
            {
                return ParameterWriteResult.Ok;
            }

            DateTime start = DateTime.Now;

            bool isInitState = false;

            // On EtherCAT-type amplifiers, OBJECT-type parameters are written only while the
            // EtherCAT state is Init. Unknown counts as not Init. Other amplifier types always
            // allow them.
            if ((SeriesInfo.Instance.IsEtherCATTypeServoAmp(targetAmp.ProductNo)))
            {
                EtherCatState ecState = GetEtherCatState(targetAmp);
                isInitState = ecState == EtherCatState.Init ? true : false;

            }
            else
            {
                isInitState = true;
            }

            var parameters = new List<Parameter>();

            foreach (var diffparam in differenceParameters)
            {
                // Ids not present on the first axis are skipped. Matching display parameters get
                // the diff value assigned before the batch write, which changes the shared display
                // model.
                var targetParam = targetAmp.Childs[0].DisplayParameters.Where(p => p.Id == diffparam.Id).FirstOrDefault();
                if (targetParam != null)
                {
                    if ((isInitState) ||
                        (targetParam.ParameterType != ParameterType.OBJECT))
                    {
                        targetParam.Value = diffparam.DisplayParameterValue;
                        parameters.Add(targetParam);
                    }
                    
                }
            }

                // All accepted parameters go to the amplifier in one call, and its result is
                // returned unchanged.
                var ret =  targetAmp.WriteParameters(parameters, writeMode);

            TimeSpan span = DateTime.Now - start;
            // Pads the elapsed time up to MinSplashTime. For example, a write that took 120 ms
            // sleeps for 380 ms more.
            if (span.TotalMilliseconds < MinSplashTime)
            {
                //最低500ms待機する
                System.Threading.Thread.Sleep(MinSplashTime - (int)span.TotalMilliseconds);
            }

            return ret;

        }

        /// <summary>
        /// Turns the raw state code into Init, OtherThanInit or Unknown. A6 amplifiers report Init
        /// as 2 and others as 1, and a failed read gives Unknown.
        /// </summary>
        EtherCatState GetEtherCatState(ServoAmp amp)
        {
            if (amp.GetEtherCatState(out var RetECState))
            {
                if (amp.IsA6)
                {
                    return ((RetECState == 2) ? 
                        EtherCatState.Init : EtherCatState.OtherThanInit);
                }
                else
                {
                    return ((RetECState == 1) ?
                        EtherCatState.Init : EtherCatState.OtherThanInit);
                }
            }
            else
            {
                return EtherCatState.Unknown;
            }
        }

        /// <summary>
        /// 書き込みエラーメッセージ表示
        /// </summary>
        /// <param name="writeResult">処理結果</param>
        /// <param name="window">メッセージ表示ウィンドウ</param>
        private void ShowWriteError(ParameterWriteResult writeResult, Window window)
        {
            //エラーメッセージ選択
            string errorMessage = string.Empty;

            // Result codes not listed here leave errorMessage empty; the dialog is still shown.
            switch (writeResult)
            {
                case ParameterWriteResult.ErrWriteRAM_All:
                    errorMessage = Resources.MsgErrorWriteRam;
                    break;
                case ParameterWriteResult.ErrWriteEEPROM_All:
                    errorMessage = Resources.MsgErrorWriteEepromAll;
                    break;
                case ParameterWriteResult.ErrWriteEEPROM:
                    errorMessage = Resources.MsgErrorWriteEepromOnly;
                    break;
                case ParameterWriteResult.ErrWriteRAM:
                    errorMessage = Resources.MsgErrorWiterRamPart;
                    break;
                case ParameterWriteResult.ErrWriteRAM_And_EEPROM:
                    errorMessage = Resources.MsgErrorWiterRamAndEepromPart;
                    break;
            }

            //メッセージ表示
            MessageDialog.ShowDialog(
                MessageDialog.MessageTypes.OK,
                errorMessage,
                window,
                MessageDialog.DefaultButton.Button1, Resources.TitleError);
        }

        /// <summary>
        /// 必要に応じてConfigコマンドを実行する
        /// </summary>
        /// <param name="targetAmp">書き込み対象のサーボアンプ</param>
        /// <param name="window">メッセージ表示ウィンドウ</param>
        /// <returns>実行結果</returns>
        private async Task<bool> ExecuteConfig(ServoAmp targetAmp, Window window)
        {
            bool hasChange = false;

            // Every child axis is checked, not just the first, and one updatable axis is enough to
            // proceed.
            foreach (var m in targetAmp.Childs)
            {
                hasChange |= m.CanUpdateParameterByConfig();
            }

            // Nothing to update via Config: the user only sees the reboot notice, and true is
            // returned so the flow continues to a positive result.
            if (!hasChange)
            {
                //Reboot対象パラメータの差異が存在しない場合は、処理を行わない
                ShowMessageDialog(Resources.MsgNeedReboot, MessageDialog.MessageTypes.OK);
                return true;
            }

            //サーボオン状態の場合はReboot不可のメッセージ表示
            if (targetAmp.IsServoOn)
            {
                // With the servo on, Config is not attempted. The user is told to turn the servo
                // off, and true is returned so the write still counts as done.
                ShowMessageDialog(Resources.MsgNeedConfigCommandAndServoOff, MessageDialog.MessageTypes.OK);
                return true;
            }

            //Rebootを実施
            return await this.RunReboot(amp);
        }

        /// <summary>
        /// Rebootを実行する
        /// </summary>
        /// <param name="targetAmp">書き込み対象のサーボアンプ</param>
        /// <returns>処理結果(true:成功 false:失敗)</returns>
        private async Task<bool> RunReboot(ServoAmp targetAmp)
        {
            // Shows its own splash and runs the Config reboot of the first axis on a worker
            // thread, padded to MinSplashTime like the parameter write.
            ShowSplash(Resources.MsgRunningConfigCommand, null);

            RebootErrorType errorType = RebootErrorType.Success;

            var ret = await Task.Run(() =>
            {
                DateTime start = DateTime.Now;

                var isSuccess = true;

                // errorType is captured by the lambda and read after the await to choose the error
                // text.
                if (!targetAmp.Reboot(targetAmp.Childs[0], out errorType, A6Command.RebootMode.Config))
                {
                    isSuccess = false;
                }

                TimeSpan span = DateTime.Now - start;
                if (span.TotalMilliseconds < MinSplashTime)
                {
                    //最低500ms待機する
                    System.Threading.Thread.Sleep(MinSplashTime - (int)span.TotalMilliseconds);
                }

                // The task result is inverted: true means the reboot failed. RunReboot inverts it
                // again when it returns.
                return !isSuccess;
            });

            CloseSplash();

            // On failure, the single-amp error message names the amplifier by DisplayName before
            // false is returned.
            if (ret)
            {
                this.ShowConfigOrSoftResetErrorMessageForSingleAmp(errorType, new List<string> { targetAmp.DisplayName });
            }

            return !ret;
        }
    }
}
