using System;

namespace CyleVik.Models
{
    /// <summary>
    /// 劣化診断情報クラス
    /// </summary>
    [Serializable]
    public class DeteriorationDiagnosisInfo
    {
        /// <summary>
        /// 状態
        /// </summary>
        public int State { get; set; } = 0;

        /// <summary>
        /// トルク指令平均値
        /// </summary>
        public int TorqueAverage { get; set; } = 0;

        /// <summary>
        /// トルク指令指標
        /// </summary>
        public int TorqueStandardDeviation { get; set; } = 0;

        /// <summary>
        /// イナーシャ推定値
        /// </summary>
        public int EstimatedInertia { get; set; } = 0;

        /// <summary>
        /// アンバランス負荷推定値
        /// </summary>
        public int EstimatedUnbalancedLoad { get; set; } = 0;

        /// <summary>
        /// クーロン摩擦推定値
        /// </summary>
        public int EstimatedDynamicFriction { get; set; } = 0;

        /// <summary>
        /// 粘性摩擦推定値
        /// </summary>
        public int EstimatedViscousFriction { get; set; } = 0;
    }
}
