/*
 * Runs motor auto-setup against the amplifier without talking to it directly: each read, write,
 * measurement and auto-setup exchange is a Func callback set by the host. Parameter values move in
 * a fixed pattern. A send copies DisplayValue to Value and, on success, Value to SettingValue. A
 * read copies Value into both. CommandCurrentResponse (step 2) sends the parameters, runs the
 * linear auto-setup steps, measures the wave and FFT, and sends the two gains that result.
 * CheckCurrentResponse (step 3) only sends and measures. The polling loops stop after PollingLimit
 * rounds or when IsStep2StopTuningClick is set.
 */
using MotorAutoSetup.Properties;
using System;
using System.Linq;
using System.Threading;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// The servo amplifier as the motor auto-setup sees it: its parameters, the setup runs and
    /// their results. Every exchange with the drive goes through the callbacks that the host
    /// program sets.
    /// </summary>
    public class ServoAmp
    {
        /// <summary>
        /// 接続状態 (Offline/Online は起動時、Connected は接続復帰時にホストが渡す名前)
        /// </summary>
        public enum ConnectionState
        {
            /// <summary>
            /// DisConnect is the first member, so a default ConnectionState means disconnected.
            /// </summary>
            DisConnect,
            Connect,
            Offline = DisConnect,
            Online = Connect,
            Connected = Connect,
        }

        public enum TuningStatus
        {
            Start,
            End
        }

        public enum MeasuringStatus
        {
            Start,
            End
        }

        public delegate void ConnectionChangedEvent(object sender);

        /// <summary>計測の最大待ち回数 (1回 10ms)</summary>
        public int PollingLimit { get; set; } = 3000;

        private ConnectionState ampState = ConnectionState.DisConnect;
        /// <summary>
        /// The Pr9.00 instance currently subscribed to. It is kept so that ClrMotorTypeEvent
        /// unsubscribes that same object even after Parameters is replaced.
        /// </summary>
        private ParametersConfig motorTypeParameter;

        public event ConnectionChangedEvent ConnectionChangedEventHandler;
        public event Action<object, TuningStatus> ReceiveAutoTuningEventHandler;
        public event Action<object, MeasuringStatus> ReceiveMeasuringEventHandler;

        #region ホストが設定するコールバック
        /// <summary>
        /// Each callback fills or sends the object passed in and returns true on success. Where a
        /// method here checks a callback for null, null counts as failure. The exception is
        /// IsValidBlockOpeFunc: when it is absent, tuning may start.
        /// </summary>
        public Func<Parameters, bool> ReadParametersEvent { get; set; }
        public Func<Parameters, bool> SendParametersEvent { get; set; }
        public Func<ParametersConfig, bool> ReadParameterEvent { get; set; }
        public Func<ParametersConfig, bool> SendParameterEvent { get; set; }
        public Func<LinearAutoSetupData, bool> ExeLinearAutoSetup { get; set; }
        public Func<WaveGraphics, bool> StartWaveGraphic { get; set; }
        public Func<WaveGraphics, bool> GetWaveGraphicData { get; set; }
        public Func<FFTParameter, bool> GetPNVoltage { get; set; }
        public Func<FFTParameter, bool> StartFFT { get; set; }
        public Func<FFTParameter, bool> GetFFTData { get; set; }
        public Func<FFTParameter, bool> ExecFFT { get; set; }
        public Func<DifferenceParameters, bool> WriteParametersEvent { get; set; }
        public Func<DifferenceParameters, bool> GetDifferenceParameters { get; set; }
        public Func<bool> IsValidBlockOpeFunc { get; set; }
        #endregion

        public AmpData AmpData { get; set; }
        /// <summary>最小サンプリング周期 [ns]</summary>
        public double MinimumSamplingCycle { get; set; }
        public Parameters Parameters { get; set; } = new Parameters();
        public WaveGraphics WaveGraphics { get; set; } = new WaveGraphics();
        public FFTParameter FFTParameter { get; set; } = new FFTParameter();
        public DifferenceParameters DifferenceParameters { get; set; } = new DifferenceParameters();
        public LinearAutoSetupParameter LinearAutoSetupParameterStep2 { get; set; } = new LinearAutoSetupParameter();
        public LinearAutoSetupParameter LinearAutoSetupParameterCoCuRsp { get; set; } = new LinearAutoSetupParameter();
        public LinearAutoSetupParameter LinearAutoSetupParameterStep3 { get; set; } = new LinearAutoSetupParameter();

        public bool IsStep2Tuning { get; private set; }
        public bool IsStep3Tuning { get; private set; }
        public bool IsMeasuring { get; private set; }
        /// <summary>チューニング中止要求</summary>
        public bool IsStep2StopTuningClick { get; set; }

        /// <summary>Pr9.00 が未選択 (0) 以外</summary>
        public bool MotorTypeSelected
        {
            // Reads the screen value, not the amplifier's, so an unsent motor-type choice already
            // counts. A missing Pr9.00 reads as 0.
            get { return this.GetDisplayValue(9, 0) != 0; }
        }

        /// <summary>Pr9.00 が VCM (3)</summary>
        public bool MotorTypeVCM
        {
            get { return this.GetDisplayValue(9, 0) == 3; }
        }

        /// <summary>
        /// 推力(トルク)制限の上限 [%]: VCM は Pr9.07 / Pr9.06 × 100、他は Pr9.07 / √2 / Pr9.06 × 100
        /// </summary>
        public long ThrustLimit
        {
            // Example: Pr9.06 = 100 and Pr9.07 = 300 give 300 / √2 ≈ 212.1, then / 100 × 100
            // floored to 212 for a non-VCM motor, or 300 for VCM. A zero or missing value gives 0,
            // which IsOverThrustLimit treats as no limit.
            get
            {
                double rated = this.GetDisplayValue(9, 6);
                double max = this.GetDisplayValue(9, 7);
                if (rated == 0 || max == 0)
                {
                    return 0;
                }
                if (this.GetDisplayValue(9, 0) != 3)
                {
                    max = max / Math.Sqrt(2);
                }
                return (long)Math.Floor(max / rated * 100);
            }
        }

        /// <summary>
        /// Pr0.13 (第1推力制限) が上限を超えているか
        /// </summary>
        public bool IsOverThrustLimit
        {
            get
            {
                long limit = this.ThrustLimit;
                return limit > 0 && this.GetDisplayValue(0, 13) > limit;
            }
        }

        public void SetAmpStatus(ConnectionState state)
        {
            // Raised on every call, even when the state is unchanged. The event carries only the
            // sender, so handlers read the new state with GetAmpState.
            this.ampState = state;
            this.ConnectionChangedEventHandler?.Invoke(this);
        }

        public ConnectionState GetAmpState()
        {
            return this.ampState;
        }

        /// <summary>
        /// Pr9.00 の変更で電気角パルス数を計算し直す
        /// </summary>
        public void SetMotorTypeEvent()
        {
            // Unsubscribes first, so repeated calls, or a call after Parameters was replaced,
            // leave a single subscription on the current Pr9.00.
            this.ClrMotorTypeEvent();
            this.motorTypeParameter = this.Parameters.GetParameter(9, 0);
            if (this.motorTypeParameter != null)
            {
                // Any change of Pr9.00's DisplayValue recomputes the pulse count of all three
                // settings.
                this.motorTypeParameter.ParameterValueChangeEventHandler += this.MotorTypeChanged;
            }
        }

        public void ClrMotorTypeEvent()
        {
            if (this.motorTypeParameter != null)
            {
                this.motorTypeParameter.ParameterValueChangeEventHandler -= this.MotorTypeChanged;
                this.motorTypeParameter = null;
            }
        }

        /// <summary>
        /// リニアオートセットアップの設定を初期値に戻す
        /// </summary>
        public void InitLinearAutoSetupParameter()
        {
            // Initialize resets each object in place, keeping its instance and subscribers.
            this.LinearAutoSetupParameterStep2.Initialize();
            this.LinearAutoSetupParameterCoCuRsp.Initialize();
            this.LinearAutoSetupParameterStep3.Initialize();
        }

        /// <summary>
        /// 電気角1周期当たりのパルス数: 回転形は Pr9.01 / Pr9.03、他は磁極ピッチ Pr9.02 の2倍をスケール分解能
        /// Pr9.01 で割った値 (Pr9.02 が 0 なら Pr9.30 の2倍)
        /// </summary>
        public void CalcElectricalAnglePulseBase()
        {
            // Example for a linear motor: Pr9.02 = 25 and Pr9.01 = 300 give 25 × 2 × 1000 / 300 =
            // 166, truncated. For type 2, Pr9.01 = 10000 and Pr9.03 = 4 give 2500. A zero divisor
            // gives 0 for type 2 and falls back to Pr9.30 × 2 for other types.
            long motorType = this.GetDisplayValue(9, 0);
            long resolution = this.GetDisplayValue(9, 1);
            long pulse;
            if (motorType == 2)
            {
                long polePairs = this.GetDisplayValue(9, 3);
                pulse = polePairs == 0 ? 0 : resolution / polePairs;
            }
            else if (this.GetDisplayValue(9, 2) != 0 && resolution != 0)
            {
                pulse = this.GetDisplayValue(9, 2) * 2 * 1000 / resolution;
            }
            else
            {
                pulse = this.GetDisplayValue(9, 30) * 2;
            }
            // All three settings get the same value. No event is raised because
            // ElectricalAnglePulse is a plain property.
            this.LinearAutoSetupParameterStep2.ElectricalAnglePulse = pulse;
            this.LinearAutoSetupParameterCoCuRsp.ElectricalAnglePulse = pulse;
            this.LinearAutoSetupParameterStep3.ElectricalAnglePulse = pulse;
        }

        /// <summary>
        /// チューニングを開始できない理由 (開始できるときは空文字)
        /// </summary>
        public string TuningStartFailedMsg()
        {
            // The order decides which message wins: offline, motor type, thrust limit, unsent
            // edits, then the host's block check, which blocks when it returns true.
            if (this.GetAmpState() == ConnectionState.DisConnect)
            {
                return Resources.AmpIsOffline;
            }
            if (!this.MotorTypeSelected)
            {
                return Resources.MsgErrorSelectMotorType;
            }
            if (this.IsOverThrustLimit)
            {
                return Resources.MsgErrorOverThrustLimit;
            }
            if (this.Parameters.UnSentParametersCheck())
            {
                return Resources.MsgErrorUnsentParamerter;
            }
            if (this.IsValidBlockOpeFunc != null && this.IsValidBlockOpeFunc())
            {
                return Resources.MsgErrorIsValidBlockOpeFunc;
            }
            return string.Empty;
        }

        /// <summary>
        /// 全パラメータの読み込み (表示値も読んだ値にする)
        /// </summary>
        public bool ReadParameters()
        {
            // A null callback and a failed read both return false and leave the display values
            // untouched.
            if (this.ReadParametersEvent == null || !this.ReadParametersEvent(this.Parameters))
            {
                return false;
            }
            // Only a successful read overwrites the display values, which drops any screen edits
            // not yet sent.
            this.Parameters.CopySettingToDisplayValue();
            return true;
        }

        /// <summary>
        /// 全パラメータの表示値を送信する
        /// </summary>
        public bool SendParameters()
        {
            var all = this.Parameters.GetAllParameter();
            foreach (var p in all)
            {
                // Value is staged from DisplayValue for the callback even if sending then fails.
                // SettingValue moves only on success, so it keeps the amplifier's last confirmed
                // value.
                p.Value = p.DisplayValue;
            }
            if (this.SendParametersEvent == null || !this.SendParametersEvent(this.Parameters))
            {
                return false;
            }
            foreach (var p in all)
            {
                p.SettingValue = p.Value;
            }
            return true;
        }

        /// <summary>
        /// 1パラメータの表示値を送信する
        /// </summary>
        public bool SendParameter(ParametersConfig parameter)
        {
            parameter.Value = parameter.DisplayValue;
            if (this.SendParameterEvent == null || !this.SendParameterEvent(parameter))
            {
                return false;
            }
            parameter.SettingValue = parameter.Value;
            return true;
        }

        /// <summary>
        /// 1パラメータを読み込む (表示値も読んだ値にする)
        /// </summary>
        public bool ReadParameter(ParametersConfig parameter)
        {
            if (this.ReadParameterEvent == null || !this.ReadParameterEvent(parameter))
            {
                return false;
            }
            // Value holds what the callback read. It becomes the amplifier value and then the
            // shown value, which raises the change events.
            parameter.SettingValue = parameter.Value;
            parameter.DisplayValue = parameter.Value;
            return true;
        }

        /// <summary>
        /// 差分パラメータを EEPROM に書き込む
        /// </summary>
        public bool WriteParameters()
        {
            // The difference list is sent as it stands; this method does not rebuild it.
            return this.WriteParametersEvent != null && this.WriteParametersEvent(this.DifferenceParameters);
        }

        /// <summary>
        /// Step 2: writes the parameters, runs the linear auto-setup (two-phase lock, scale
        /// direction, Q-axis voltage), measures the command current response and the frequency
        /// response, and sets and sends the current gains Pr9.13 and Pr9.14 that follow from it.
        /// </summary>
        public bool CommandCurrentResponse(out string msg)
        {
            // The flag and the Start event come before the try, so the finally pairs them with End
            // on success, failure or exception.
            this.IsStep2Tuning = true;
            this.ReceiveAutoTuningEventHandler?.Invoke(this, TuningStatus.Start);
            try
            {
                // Screen edits are sent first, so the auto-setup runs with them.
                if (!this.SendParameters())
                {
                    msg = Resources.MsgErrorFailedSendParameter;
                    return false;
                }
                if (!this.RunLinearAutoSetup(this.LinearAutoSetupParameterStep2, out msg))
                {
                    return false;
                }
                if (!this.MeasureResponse(out msg))
                {
                    return false;
                }
                // The gains now on screen are the starting point. FFTMeasure takes them by ref,
                // and the values it leaves are the ones sent.
                double propGain = this.GetDisplayValue(9, 13);
                double inteGain = this.GetDisplayValue(9, 14);
                if (!this.FFTParameter.FFTMeasure(ref propGain, ref inteGain))
                {
                    msg = Resources.MsgErrorNotGainTuning;
                    return false;
                }
                // Pr9.13, then Pr9.14. A missing parameter is skipped, the long cast truncates a
                // gain such as 123.9 to 123, and a failed send stops before the second gain.
                foreach (var gain in new[] { Tuple.Create(13, propGain), Tuple.Create(14, inteGain) })
                {
                    var parameter = this.Parameters.GetParameter(9, gain.Item1);
                    if (parameter == null)
                    {
                        continue;
                    }
                    parameter.DisplayValue = (long)gain.Item2;
                    if (!this.SendParameter(parameter))
                    {
                        msg = Resources.MsgErrorFailedSendParameter;
                        return false;
                    }
                }
                msg = string.Empty;
                return true;
            }
            finally
            {
                // This finally leaves the cancel request as it is; CheckCurrentResponse's finally
                // resets it.
                this.IsStep2Tuning = false;
                this.ReceiveAutoTuningEventHandler?.Invoke(this, TuningStatus.End);
            }
        }

        /// <summary>
        /// Step 3: measures the command current response and the frequency response with the
        /// gains now set, without changing them.
        /// </summary>
        public bool CheckCurrentResponse(out string msg)
        {
            this.IsStep3Tuning = true;
            this.ReceiveAutoTuningEventHandler?.Invoke(this, TuningStatus.Start);
            try
            {
                if (!this.SendParameters())
                {
                    msg = Resources.MsgErrorFailedSendParameter;
                    return false;
                }
                return this.MeasureResponse(out msg);
            }
            finally
            {
                this.IsStep3Tuning = false;
                // Resets the cancel request at the end of step 3, whatever the outcome.
                this.IsStep2StopTuningClick = false;
                this.ReceiveAutoTuningEventHandler?.Invoke(this, TuningStatus.End);
            }
        }

        /// <summary>
        /// リニアオートセットアップ一連の実行
        /// </summary>
        private bool RunLinearAutoSetup(LinearAutoSetupParameter parameter, out string msg)
        {
            // A VCM runs only the VCM Q-axis voltage detection. Other motors run two-phase lock
            // and scale direction when TwoPhaseLockFlag is set, followed by the plain Q-axis
            // voltage detection.
            var steps = new System.Collections.Generic.List<Action<LinearAutoSetup>>();
            if (parameter.TwoPhaseLockFlag && !this.MotorTypeVCM)
            {
                steps.Add(s => s.TwoPhaseLock(parameter));
                steps.Add(s => s.ScaleDirection(parameter));
            }
            if (this.MotorTypeVCM)
            {
                steps.Add(s => s.DetectQvoltageVCM(parameter));
            }
            else
            {
                steps.Add(s => s.DetectQvoltage(parameter));
            }

            foreach (var step in steps)
            {
                // Each step starts from a new LinearAutoSetup and calls its action repeatedly
                // until the status is Success or Error.
                var setup = new LinearAutoSetup();
                int count = 0;
                while (setup.NowStatus != LinearAutoSetup.Status.Success && setup.NowStatus != LinearAutoSetup.Status.Error)
                {
                    // Cancel is checked before each call, and each call counts toward
                    // PollingLimit. With the default of 3000 rounds and 10 ms sleeps, a step that
                    // never finishes gives up after roughly 30 s plus call time.
                    if (this.IsStep2StopTuningClick)
                    {
                        msg = Resources.MsgStopTuningForUserCancel;
                        return false;
                    }
                    if (++count > this.PollingLimit)
                    {
                        msg = Resources.MsgErrorFailedLinearAutoSetup;
                        return false;
                    }
                    step(setup);
                    // Sleeps only while the status is Execute or Initialize; any other unfinished
                    // status is polled again at once.
                    if (setup.NowStatus == LinearAutoSetup.Status.Execute || setup.NowStatus == LinearAutoSetup.Status.Initialize)
                    {
                        Thread.Sleep(10);
                    }
                }
                if (setup.NowStatus == LinearAutoSetup.Status.Error)
                {
                    msg = Resources.MsgErrorFailedLinearAutoSetup;
                    return false;
                }
            }

            // The amplifier sets the found values itself, so they are read back.
            if (this.ReadParametersEvent != null && !this.ReadParameters())
            {
                msg = Resources.MsgErrorFailedReadParameter;
                return false;
            }
            msg = string.Empty;
            return true;
        }

        /// <summary>
        /// 指令電流応答と周波数特性の計測
        /// </summary>
        private bool MeasureResponse(out string msg)
        {
            this.IsMeasuring = true;
            this.ReceiveMeasuringEventHandler?.Invoke(this, MeasuringStatus.Start);
            try
            {
                // Short-circuit: the FFT runs only after the wave succeeds, and msg comes from the
                // first step that fails.
                return this.MeasureWave(out msg) && this.MeasureFFT(out msg);
            }
            finally
            {
                this.IsMeasuring = false;
                this.ReceiveMeasuringEventHandler?.Invoke(this, MeasuringStatus.End);
            }
        }

        /// <summary>
        /// 指令電流応答の波形計測
        /// </summary>
        private bool MeasureWave(out string msg)
        {
            var wave = this.WaveGraphics;
            // Clears the previous measurement, then samples at the amplifier's minimum cycle.
            wave.InitMeasurement();
            wave.SamplingCycle = this.MinimumSamplingCycle;
            if (this.StartWaveGraphic == null || !this.StartWaveGraphic(wave))
            {
                msg = Resources.MsgErrorFailedStartMeasurement;
                return false;
            }
            int count = 0;
            while (wave.NowStatus != WaveGraphics.Status.Compleated)
            {
                if (this.IsStep2StopTuningClick)
                {
                    msg = Resources.MsgStopMeasurementForUserCancel;
                    return false;
                }
                // The return value says whether data arrived. A round with no data sleeps 10 ms,
                // while a round with data polls again at once. An invalid-parameter or overload
                // status fails even when data arrived.
                bool received = this.GetWaveGraphicData(wave);
                if (wave.NowStatus == WaveGraphics.Status.Error_Invalid_parameter
                    || wave.NowStatus == WaveGraphics.Status.Input_over_load_measurement
                    || ++count > this.PollingLimit)
                {
                    msg = Resources.MsgErrorFailedGetWaveGraphicData;
                    return false;
                }
                if (!received)
                {
                    Thread.Sleep(10);
                }
            }
            // Overshoot is computed only from a completed wave.
            wave.CalcOvershoot();
            msg = string.Empty;
            return true;
        }

        /// <summary>
        /// 周波数特性の計測 (ホワイトノイズ印加 → データ受信 → FFT 演算)
        /// </summary>
        private bool MeasureFFT(out string msg)
        {
            var fft = this.FFTParameter;
            // Preset so that each bare return false below reports the FFT configuration error;
            // only a cancel replaces it.
            msg = Resources.MsgErrorFailedFFTConfig;
            fft.InitFftData();
            fft.SetCarrierFrequency(this.GetDisplayValue(9, 11));
            // The minimum sampling cycle converted from ns to seconds.
            fft.DataInit(this.MinimumSamplingCycle / 1000000000.0);
            if (this.GetPNVoltage == null || !this.GetPNVoltage(fft))
            {
                return false;
            }
            // Status is set to PrevFFT before StartFFT, and the loop then waits for Success.
            fft.NowStatus = FFTParameter.Status.PrevFFT;
            if (this.StartFFT == null || !this.StartFFT(fft))
            {
                return false;
            }
            int count = 0;
            while (fft.NowStatus != FFTParameter.Status.Success)
            {
                if (this.IsStep2StopTuningClick)
                {
                    msg = Resources.MsgStopMeasurementForUserCancel;
                    return false;
                }
                bool received = this.GetFFTData(fft);
                if (fft.NowStatus == FFTParameter.Status.Error || ++count > this.PollingLimit)
                {
                    return false;
                }
                if (!received)
                {
                    Thread.Sleep(10);
                }
            }
            if (this.ExecFFT == null || !this.ExecFFT(fft))
            {
                return false;
            }
            fft.SetFFTGainConf(this.GetDisplayValue(16, 3));
            fft.SetSmoothing(2);
            fft.FrequencyCalc();

            var wave = this.WaveGraphics;
            wave.GainList.Clear();
            wave.PhaseList.Clear();
            // Example: a 50000 ns minimum cycle and SamplingRate 3 give 50e-6 × 4 = 200 µs per
            // sample. With DataNum 1024, point i = 10 lies at 10 / 0.0002 / 1024 ≈ 48.8 Hz.
            double cycle = this.MinimumSamplingCycle / 1000000000.0 * (fft.SamplingRate + 1);
            // Starts at 1 to skip the DC bin and stays below DataNum / 2, the Nyquist limit, so
            // only distinct positive frequencies are plotted.
            for (int i = 1; i < fft.DataNum / 2; i++)
            {
                double frequency = i / cycle / fft.DataNum;
                wave.GainList.Add(new CurrentGraphPoint(frequency, fft.DiffAmplitude[i]));
                wave.PhaseList.Add(new CurrentGraphPoint(frequency, fft.DiffPhase[i]));
            }
            msg = string.Empty;
            return true;
        }

        private void MotorTypeChanged(ParametersConfig parameter)
        {
            // The argument is ignored; the count is recomputed from the current display values.
            this.CalcElectricalAnglePulseBase();
        }

        private long GetDisplayValue(int assort, int no)
        {
            var parameter = this.Parameters.GetParameter(assort, no);
            // A missing parameter reads as 0, which the motor-type, thrust and pulse calculations
            // above treat as unset or zero.
            return parameter == null ? 0 : parameter.DisplayValue;
        }
    }
}
