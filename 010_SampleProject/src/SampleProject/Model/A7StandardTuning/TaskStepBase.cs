/*
 * Defines the shared shape of every tuning step. The constructor binds the amp, the preference and
 * the result object the step writes monitors into. PreProcess is called to reset a step, and
 * Process is then polled, returning the next A7TuningStatus. Steps report failures through
 * TuningError and TuningAlert, and can ask the outside for PLC actions through the two event
 * delegates.
 */
using SampleProject.Model.Device;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// ゲイン調整の各ステップの基底クラス
    /// </summary>
    public abstract class TaskStepBase
    {
        /// <summary>
        /// 要求PLC指令イベント
        /// </summary>
        public RequestPLCCommandEventHandler RequestPLCCommandEvent { get; set; }

        /// <summary>
        /// 停止要求PLC指令イベント
        /// </summary>
        public StopRequestPLCCommandEventHandler StopRequestPLCCommandEvent { get; set; }

        /// <summary>
        /// チューニング結果
        /// </summary>
        public A7TuningResult TuningResult { get; set; }

        /// <summary>
        /// ゲイン調整エラー
        /// </summary>
        public byte TuningError { get; protected set; }

        /// <summary>
        /// ゲイン調整アラーム
        /// </summary>
        public short TuningAlert { get; protected set; }

        /// <summary>
        /// ステップが終了済みかどうか
        /// </summary>
        protected bool IsComplated { get; set; }

        /// <summary>
        /// ターゲットアンプ
        /// </summary>
        protected ServoAmp TargetAmp { get; set; }

        /// <summary>
        /// ゲイン調整設定
        /// </summary>
        protected A7TuningPreference Preference { get; set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp"></param>
        /// <param name="pref"></param>
        /// <param name="result"></param>
        public TaskStepBase(ServoAmp amp, A7TuningPreference pref, A7TuningResult result)
        {
            // The values are stored as given, without null checks, so a missing amp or preference
            // only fails when a step first uses it.
            TargetAmp = amp;
            Preference = pref;
            TuningResult = result;
        }

        /// <summary>
        /// 上位制御指令操作完了設定
        /// </summary>
        public virtual void ComplateUpperControllerOperation()
        {
        }

        /// <summary>
        /// 前処理
        /// </summary>
        public abstract bool PreProcess();

        /// <summary>
        /// 処理
        /// </summary>
        /// <returns>処理完了状態</returns>
        public abstract A7TuningStatus Process();

        /// <summary>
        /// bitフラグの確認関数
        /// </summary>
        /// <param name="target"></param>
        /// <param name="bitFlag"></param>
        /// <returns></returns>
        protected bool CheckBitFlag(byte target, byte bitFlag)
        {
            // Returns true only when every bit of bitFlag is set in target. For example, target
            // 0x30 with flag 0x20 gives true, but target 0x20 with flag 0x30 gives false.
            if ((target & bitFlag) == bitFlag)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// ゲイン調整の試運転結果モニタの保存
        /// </summary>
        /// <param name="monitors"></param>
        protected virtual void SaveTuningResultMonitor(A7TuningResult.TuningResultMonitors monitors)
        {
            // Overwrites each listed monitor field unconditionally, even with zero.
            // ResonanceFrequency and VibrationFrequency are not copied here, so subclasses that
            // need them copy them themselves.
            TuningResult.Monitors.TrialCount = monitors.TrialCount;
            TuningResult.Monitors.InertiaRatio = monitors.InertiaRatio;
            TuningResult.Monitors.UnbalancedLoad = monitors.UnbalancedLoad;
            TuningResult.Monitors.DynamicFrictionTorque = monitors.DynamicFrictionTorque;
            TuningResult.Monitors.ViscousFrictionTorque = monitors.ViscousFrictionTorque;
            TuningResult.Monitors.Movement = monitors.Movement;
            TuningResult.Monitors.MaxSpeed = monitors.MaxSpeed;
            TuningResult.Monitors.AccelerationAndDecelerationTime = monitors.AccelerationAndDecelerationTime;
            TuningResult.Monitors.WaitTime = monitors.WaitTime;
            TuningResult.Monitors.CommandTime = monitors.CommandTime;
            TuningResult.Monitors.CommandSpeedMax = monitors.CommandSpeedMax;
            TuningResult.Monitors.CommandSpeedMin = monitors.CommandSpeedMin;
            TuningResult.Monitors.CommandMovement = monitors.CommandMovement;
            TuningResult.Monitors.StabilizationTime = monitors.StabilizationTime;
            TuningResult.Monitors.OverShooot = monitors.OverShooot;
            TuningResult.Monitors.OverInpNum = monitors.OverInpNum;

            // Subclasses decide when this copy happens. TaskStep5 calls it only when
            // CommandMovement is positive, and TaskStep6_1 calls it after each measurement-start
            // exchange and once during polling.
            TuningResult.Monitors.VibrationLevel = monitors.VibrationLevel;
            TuningResult.Monitors.LoadRatio = monitors.LoadRatio;
            TuningResult.Monitors.Tact = monitors.Tact;
            TuningResult.Monitors.ZeroSpeedNum = monitors.ZeroSpeedNum;
            TuningResult.Monitors.MotorSpeedMax = monitors.MotorSpeedMax;
            TuningResult.Monitors.MotorSpeedMin = monitors.MotorSpeedMin;
            TuningResult.Monitors.TorqueMax = monitors.TorqueMax;
            TuningResult.Monitors.TorqueMin = monitors.TorqueMin;
            TuningResult.Monitors.PositionDeviationMax = monitors.PositionDeviationMax;
            TuningResult.Monitors.PositionDeviationMin = monitors.PositionDeviationMin;
            TuningResult.Monitors.SlightVibrationNum = monitors.SlightVibrationNum;
            TuningResult.Monitors.StabilizationOverInpNum = monitors.StabilizationOverInpNum;
            TuningResult.Monitors.RegenerationLoadRate = monitors.RegenerationLoadRate;
        }

        /// <summary>
        /// 要求PLC指令Event定義
        /// </summary>
        /// <param name="sender"></param>
        public delegate void RequestPLCCommandEventHandler(object sender);

        /// <summary>
        /// 停止要求PLC指令Event定義
        /// </summary>
        /// <param name="sender"></param>
        public delegate void StopRequestPLCCommandEventHandler(object sender);
    }
}
