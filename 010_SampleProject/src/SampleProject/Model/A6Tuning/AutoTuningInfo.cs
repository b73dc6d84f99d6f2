/*
 * Holds one set of auto-tuning values as plain integer properties, plus the list of parameters
 * that came back with them. It contains no logic; every integer starts at 0 until a caller assigns
 * it.
 */
using System.Collections.Generic;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.Model.A6Tuning
{
    public class AutoTuningInfo
    {
        public int Rigidity { get; set; }

        public int Mode { get; set; }

        public int TestNo { get; set; }

        public int StabilizationTime { get; set; }

        public int CoinNum { get; set; }

        public int StabilizationOverInpNum { get; set; }

        public int CoinNum2 { get; set; }

        public int OscingLevel { get; set; }

        public int LoadRatio { get; set; }

        public int TactTime { get; set; }

        public int CommandTime { get; set; }

        /// <summary>
        /// ゼロ速度検出幅の値
        /// </summary>
        public int ZeroSpeedNum { get; set; }

        /// <summary>
        /// 速度指令の最大値
        /// </summary>
        public int CommandSpeedMax { get; set; }

        /// <summary>
        /// 速度指令の最小値
        /// </summary>
        public int CommandSpeedMin { get; set; }

        /// <summary>
        /// Motor速度の最大値
        /// </summary>
        public int MotorSpeedMax { get; set; }

        /// <summary>
        /// Motor速度の最小値
        /// </summary>
        public int MotorSpeedMin { get; set; }

        /// <summary>
        /// トルク値の最大値
        /// </summary>
        public int TorqueMax { get; set; }

        /// <summary>
        /// トルク値の最小値
        /// </summary>
        public int TorqueMin { get; set; }

        /// <summary>
        /// 位置偏差の最大値
        /// </summary>
        public int PositionDeviationMax { get; set; }

        /// <summary>
        /// 位置偏差の最小値
        /// </summary>
        public int PositionDeviationMin { get; set; }

        public int InertiaRatio { get; set; }

        public int UnbalancedLoad { get; set; }

        public int DynamicFrictionTorque { get; set; }

        public int ViscousFrictionTorque { get; set; }

        /// <summary>
        /// 共振周波数
        /// </summary>
        public int ResonanceFrequency { get; set; }

        /// <summary>
        /// 制振周波数
        /// </summary>
        public int VibrationFrequency { get; set; }

        /// <summary>
        /// 微振動回数
        /// </summary>
        public int SlightVibrationNum { get; set; }

        /// <summary>
        /// オーバーシュート
        /// </summary>
        public int OverShoot { get; set; }

        /// <summary>
        /// 指令移動量
        /// </summary>
        public int CommandMovement { get; set; }

        /// <summary>
        /// Starts as an empty list, so callers can add to it without a null check. Because the
        /// setter is public, a caller can still replace the list with null.
        /// </summary>
        public List<Parameter> RepliedParameters { get; set; } = new List<Parameter>();
    }
}
