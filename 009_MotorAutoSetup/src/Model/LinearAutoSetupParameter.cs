/*
 * Holds one set of linear auto-setup settings together with their defaults: 30 %, 100 ms, 20 %, an
 * automatic stop pulse and two-phase lock on. Each set of one of the three numeric properties
 * raises the value-change event with this object. The other properties raise nothing on their own.
 * CopyFrom overwrites every field and then raises both events once, and Initialize uses it to
 * return to the defaults.
 */
using System;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// Settings of one linear auto-setup run (step 2, the command current response, step 3):
    /// what the LinearAutoSetupData packets send to the amplifier.
    /// </summary>
    public class LinearAutoSetupParameter
    {
        /// <summary>
        /// 停止パルス出力モード
        /// </summary>
        public enum StopPulSelects : byte
        {
            Fixed = 0,
            Auto = 1
        }

        /// <summary>
        /// These are backing fields, so CopyFrom can write the numbers without raising the change
        /// event once per value.
        /// </summary>
        private int thrustCommandValue = 30;
        private int thrustCommandChangeTime = 100;
        private int detectQvoltageOvershootThreshold = 20;

        /// <summary>数値設定変更イベント</summary>
        public event Action<LinearAutoSetupParameter> LinearAutoSetupParameterChangeEventHandler;

        /// <summary>選択設定変更イベント</summary>
        public event Action LinearAutoSetupParameterSelectChangeEventHandler;

        /// <summary>推力(トルク)指令値 [%]</summary>
        public int ThrustCommandValue
        {
            get { return this.thrustCommandValue; }
            // Raised on every set, even when the value is the same.
            set { this.thrustCommandValue = value; this.LinearAutoSetupParameterChangeEventHandler?.Invoke(this); }
        }

        /// <summary>推力(トルク)指令変化時間 [ms]</summary>
        public int ThrustCommandChangeTime
        {
            get { return this.thrustCommandChangeTime; }
            set { this.thrustCommandChangeTime = value; this.LinearAutoSetupParameterChangeEventHandler?.Invoke(this); }
        }

        /// <summary>実電流偏差過大しきい値 [%]</summary>
        public int DetectQvoltageOvershootThreshold
        {
            get { return this.detectQvoltageOvershootThreshold; }
            set { this.detectQvoltageOvershootThreshold = value; this.LinearAutoSetupParameterChangeEventHandler?.Invoke(this); }
        }

        public StopPulSelects StopPulseSelect { get; set; } = StopPulSelects.Auto;

        /// <summary>二相ロック調整の有無</summary>
        public bool TwoPhaseLockFlag { get; set; } = true;

        /// <summary>機械エンド衝突調整の有無</summary>
        public bool MechanicalEndState { get; set; }

        /// <summary>電気角1周期当たりのパルス数</summary>
        public long ElectricalAnglePulse { get; set; }

        /// <summary>
        /// 指令変化時間の名称 (回転形は トルク、それ以外は推力)
        /// </summary>
        [Newtonsoft.Json.JsonIgnore]
        public string ChangeThrustCommandChangeTimeName
        {
            get
            {
                // Reads Pr9.00 of the manager's live amplifier, not of this object. The property
                // is left out of the saved JSON, and a missing Pr9.00 gives the thrust name.
                var motorType = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 0);
                return motorType != null && motorType.DisplayValue == 2 ? Properties.Resources.TorqueCommandChangeTime : Properties.Resources.ThrustCommandChangeTime;
            }
        }

        /// <summary>
        /// 初期値に戻す
        /// </summary>
        public void Initialize()
        {
            // A new instance carries the initializer defaults. Copying them in place keeps this
            // object and its event subscribers.
            this.CopyFrom(new LinearAutoSetupParameter());
        }

        /// <summary>
        /// 他の設定を写す (保存ファイルの読み込み、初期化)
        /// </summary>
        public void CopyFrom(LinearAutoSetupParameter source)
        {
            // The fields are written directly, and both events fire once at the end, so a listener
            // sees the complete new set rather than a partly copied one.
            this.thrustCommandValue = source.ThrustCommandValue;
            this.thrustCommandChangeTime = source.ThrustCommandChangeTime;
            this.detectQvoltageOvershootThreshold = source.DetectQvoltageOvershootThreshold;
            this.StopPulseSelect = source.StopPulseSelect;
            this.TwoPhaseLockFlag = source.TwoPhaseLockFlag;
            this.MechanicalEndState = source.MechanicalEndState;
            this.ElectricalAnglePulse = source.ElectricalAnglePulse;
            this.LinearAutoSetupParameterChangeEventHandler?.Invoke(this);
            this.LinearAutoSetupParameterSelectChangeEventHandler?.Invoke();
        }
    }
}
