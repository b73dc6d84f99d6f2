/*
 * Runs the external-command step. PreProcess configures four measurement channels, a sampling
 * cycle and a rising trigger, then starts waveform reading. Process is polled, and each call
 * counts as 200 ms. Without an upper controller it waits about one eighth of the recording span
 * before sending 0x0020 to start measuring. With an upper controller it sends 0x0020 once the amp
 * is no longer measuring and raises the stop-request event. Each later poll sends 0x0000, saves
 * the trial monitors once, and moves to Step6_2 when status bit 0x20 is set and the waveform has
 * triggered or completed.
 */
using System.Threading.Tasks;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// Step6_1 外部指令実行
    /// </summary>
    public class TaskStep6_1 : TaskStepBase
    {

        /// <summary>
        /// 上位からのPLCのstop-requestコマンドを表示し終わっているかどうか
        /// </summary>
        private bool isShowStopRequestPLCCommandMessage;

        /// <summary>
        /// Stepが開始されてからの経過時間[msec]
        /// </summary>
        private int elapsedTime;

        /// <summary>
        /// 開始するまでに最低限待つ必要がある時間[msec]
        /// </summary>
        private uint waitTime;

        /// <summary>
        /// waitTime経過したかどうか
        /// </summary>
        private bool isTimeElapsed;

        /// <summary>
        /// 試運転データが取得済みかどうか
        /// </summary>
        private bool doneGetResult;

        /// <summary>
        /// ポーリング周期[msec]
        /// </summary>
        private readonly int pollingCycle = 200;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp"></param>
        /// <param name="pref"></param>
        /// <param name="result"></param>
        public TaskStep6_1(ServoAmp amp, A7TuningPreference pref, A7TuningResult result) : base(amp, pref, result)
        {
        }


        /// <summary>
        /// 前処理
        /// </summary>
        public override bool PreProcess()
        {
            bool ret = true;
            // Reset so that the trial monitors are saved exactly once per run in Process.
            doneGetResult = false;

            //測定CH設定
            this.TargetAmp.WaveGraphicParameter.MeasurementParameter.SetUnUsedToAllCh();
            // All channels are first marked unused, so only these four slots take part in the
            // measurement.
            this.TargetAmp.WaveGraphicParameter.MeasurementParameter.Channels[0] = 0;

            this.TargetAmp.WaveGraphicParameter.MeasurementParameter.Channels[1] = 1;
            this.TargetAmp.WaveGraphicParameter.MeasurementParameter.Channels[2] = 4;
            this.TargetAmp.WaveGraphicParameter.MeasurementParameter.Channels[3] = 30;

            //サンプリング周期計算
            bool triangularWave = false;
            // These starting values only satisfy definite assignment. In the branch that calls
            // CalculateOperationTime both are overwritten, and in upper-controller mode the
            // trigger level is fixed at 50 anyway.
            double tempMaxSpeed = 50d;
            if (Preference.UseUpperController)
            {
                // Uses a fixed 1,000,000 ns cycle, because no operation time is calculated in this
                // mode.
                this.TargetAmp.WaveGraphicParameter.BootParameter.SamplingCycle = 1000000;
            }
            else
            {
                // The non-short-circuit & evaluates all four calls even if one fails, and the
                // branch is taken only when every call returns true.
                if (ret & TargetAmp.ReadParameter(2, 0x40, out var accelerationTime)
                    & TargetAmp.ReadParameter(2, 0x41, out var decelerationTime)
                    & TargetAmp.ReadParameter(2, 0x42, out var biasAcceleration)
                    & TargetAmp.CalculateOperationTime((int)accelerationTime, (short)decelerationTime,
                        (short)biasAcceleration, out var operationTime, out triangularWave, out tempMaxSpeed))
                {
                    // Dividing here and multiplying by 1e6 inside CalcSamplingCycleNsec means the
                    // resulting cycle is a power-of-two multiple of GetSamplingCycleMin's value.
                    double samplingCycleMin = TargetAmp.GetSamplingCycleMin() / 1000000d;
                    TargetAmp.WaveGraphicParameter.BootParameter.SamplingCycle =
                        CalcSamplingCycleNsec(operationTime, Preference.TargetSettingTime, samplingCycleMin);
                }
                else
                {
                    TargetAmp.WaveGraphicParameter.BootParameter.SamplingCycle = 1000000;
                }
            }

            TargetAmp.WaveGraphicParameter.BootParameter.TrgCombination = TriggerCombination.A_TRIGGER;
            TargetAmp.WaveGraphicParameter.BootParameter.TrgPosition = TriggerPosition.ONE_EIGHTH;

            // Trigger slot 0 watches target 1, and the trigger position of one eighth matches the
            // one-eighth wait computed below.
            TargetAmp.WaveGraphicParameter.BootParameter.TriggerParameters[0].TrgTarget = 1;

            int triggerLevel;
            if (Preference.UseUpperController)
            {
                triggerLevel = 50;
            }
            else
            {
                // If any of MaxSpeed, AccelerationTime or Movement is zero, the fixed level of 50
                // is used.
                if (Preference.MaxSpeed != 0
                    && Preference.AccelerationTime != 0
                    && Preference.Movement != 0)
                {
                    triggerLevel = CalcTrgLevel(triangularWave, tempMaxSpeed, Preference.MaxSpeed);
                }
                else
                {
                    triggerLevel = 50;
                }
            }

            TargetAmp.WaveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels = triggerLevel;
            TargetAmp.WaveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope = TriggerSlope.RISE;
            TargetAmp.WaveGraphicParameter.BootParameter.TriggerParameters[0].Filter = 0;

            // If the parameters cannot be sent, reading is not started, but PreProcess still
            // returns true.
            if (TargetAmp.SetWaveGraphicParameter())
            {
                TargetAmp.StartReadingWaveGraphic(true, true, false);
            }

            isShowStopRequestPLCCommandMessage = false;
            this.IsComplated = false;
            this.TuningError = 0;
            if (!Preference.UseUpperController)
            {
                long tempSamplingCycleNsec = TargetAmp.WaveGraphicParameter.BootParameter.SamplingCycle;
                long tempSamplingDataNum = TargetAmp.WaveGraphicParameter.SamplingDataNum;
                // Computes one eighth of the recording span in milliseconds. For example,
                // 1,000,000 ns × 2048 samples / 8 / 1,000,000 gives 256 ms.
                waitTime = (uint)(tempSamplingCycleNsec * tempSamplingDataNum / 8) / 1000000;
                P7Log.Print(P7LogTypes.Normal,
                    $"cycleNsec:{tempSamplingCycleNsec},dataNum:{tempSamplingDataNum},waitTime:{waitTime}");
                P7Log.Print(P7LogTypes.Normal, $"波形測定開始待ち:{waitTime}msec");
                this.elapsedTime = 0;
                this.isTimeElapsed = false;
            }

            return true;
        }


        /// <summary>
        /// 処理
        /// </summary>
        public override A7TuningStatus Process()
        {
            short operation = 0x0000;
            byte read = 0;
            byte error = 0;
            short alert = 0;
            A7TuningResult.TuningResultMonitors monitors = new A7TuningResult.TuningResultMonitors();

            //完了している場合は次ステップへ遷移
            if (IsComplated)
            {
                return A7TuningStatus.Step6_2;
            }

            if (!isTimeElapsed)
            {
                // Time is counted rather than measured, so this assumes one call per 200 ms
                // polling cycle. With a 256 ms wait, the second call (400 ms) starts the
                // measurement.
                this.elapsedTime += this.pollingCycle;

                // The comparison is strict, so even a zero wait takes one call before the
                // measurement starts.
                if (this.waitTime < this.elapsedTime)
                {
                    this.isTimeElapsed = true;
                    P7Log.Print(P7LogTypes.Normal, "波形測定開始前待ち完了⇒STEP6開始");

                    //波形測定開始
                    operation = 0x0020;
                    read = 0;
                    error = 0;
                    alert = 0;
                    monitors = new A7TuningResult.TuningResultMonitors();

                    // If this exchange fails, the step neither errors nor retries the start, and
                    // it continues to the polling below.
                    if (this.TargetAmp.StartA7Tuning(operation, ref read, ref error, ref alert, ref monitors))
                    {
                        this.SaveTuningResultMonitor(monitors);
                        bool isAlert = (read & 0x40) > 0;
                        if (error != 0 || isAlert)
                        {
                            this.TuningError = error;
                            this.TuningAlert = alert;
                            return A7TuningStatus.Error;
                        }

                        // 波形測定開始した後に、ステータスが波形測定済みの場合があるので
                        // この場合は外部指令の実行を完了とする
                        if (read == 0x20)
                        {
                            IsComplated = true;
                        }
                    }
                }
            }

            // This block runs once per PreProcess, on the first poll that finds the amp not
            // measuring. It always returns Step6_1, so the normal polling resumes on the next
            // call.
            if (Preference.UseUpperController && !TargetAmp.IsMeasuring && !this.isShowStopRequestPLCCommandMessage)
            {
                _ = Task.Run(delegate
                {
                    this.StopRequestPLCCommandEvent?.Invoke(this);
                });
                isShowStopRequestPLCCommandMessage = true;

                operation = 0x0020;

                read = 0;
                error = 0;
                alert = 0;
                monitors = new A7TuningResult.TuningResultMonitors();
                if (this.TargetAmp.StartA7Tuning(operation, ref read, ref error, ref alert, ref monitors))
                {
                    this.SaveTuningResultMonitor(monitors);
                    bool isAlert = (read & 0x40) > 0;
                    if (error != 0 || isAlert)
                    {
                        this.TuningError = error;
                        this.TuningAlert = alert;
                        return A7TuningStatus.Error;
                    }
                }

                return A7TuningStatus.Step6_1;
            }
            //指令実行
            operation = 0x0000;
            read = 0;
            error = 0;
            alert = 0;
            monitors = new A7TuningResult.TuningResultMonitors();
            if (!this.TargetAmp.StartA7Tuning(operation, ref read, ref error, ref alert, ref monitors))
            {
                //エラーの場合
                return A7TuningStatus.Error;
            }

            //試運転結果の取得
            //ステータスのbit5が0で、指令距離が0より大きく、未取得の場合に取得。
            if (!CheckBitFlag(read, 0x20) && !doneGetResult && monitors.CommandMovement > 0)
            {
                this.SaveTuningResultMonitor(monitors);
                doneGetResult = true;
            }

            bool isAlert2 = (read & 0x40) > 0;
            if (error != 0 || isAlert2)
            {
                this.TuningError = error;
                return A7TuningStatus.Error;
            }

            // Bit 0x20 alone is not enough. The waveform must also be in the Trigger or Ok state,
            // or polling continues.
            if (CheckBitFlag(read, 0x20))
            {
                if (this.TargetAmp.WaveMeasurementStatus == WaveMeasurementStatus.Trigger ||
                    this.TargetAmp.WaveMeasurementStatus == WaveMeasurementStatus.Ok)
                {
                    this.IsComplated = true;
                    return A7TuningStatus.Step6_2;
                }
            }

            return A7TuningStatus.Step6_1; //Step6_1継続
        }

        /// <summary>
        /// Halves the span to sample into samplingNum points and picks the smallest power-of-two
        /// multiple (1 to 16384) of the minimum cycle that exceeds it. For example, operationTime
        /// 700 and targetSettingTime 100 give 2×(800+100)/2048 ≈ 0.879. With a minimum of 0.125,
        /// i=8 is the first fit (1.0), so the result is 1,000,000. If no multiple fits,
        /// 2,000,000,000 is returned.
        /// </summary>
        public long CalcSamplingCycleNsec(double operationTime, short targetSettingTime,
            double samplingCycleMin, int samplingNum = 2048)
        {
            double sumTime =
                2 * (operationTime * 8.0 / 7 + targetSettingTime) / (double)(samplingNum);
            for (int i = 1; i < 32000; i *= 2)
            {
                if (sumTime < samplingCycleMin * i)
                {
                    return (long)(i * samplingCycleMin * 1000000);
                }
            }

            return 2000000000;
        }

        /// <summary>
        /// Returns half the speed when it is below 100 and 50 otherwise, so the level never exceeds
        /// 50. A triangular profile uses the calculated peak speed (for example 70.0 gives 35), and
        /// any other profile uses the configured maximum with integer division (99 gives 49).
        /// </summary>
        public int CalcTrgLevel(bool isTriangularWave, double tempMaxSpeed_rpm, short maxSpeed)
        {
            if (isTriangularWave)
            {
                if (tempMaxSpeed_rpm < 100)
                {
                    return (int)(tempMaxSpeed_rpm / 2);
                }
                else
                {
                    return 50;
                }
            }
            else
            {
                if (maxSpeed < 100)
                {
                    return maxSpeed / 2;
                }
                else
                {
                    return 50;
                }
            }
        }
    }
}
