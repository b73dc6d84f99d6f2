/*
 * Holds the settings for one A7 standard tuning run: motion conditions, targets, the items to
 * tune, the parameters saved before tuning and whether to restore them at the end. The class
 * derives from ViewModelBase, but its auto-properties raise no change notifications of their own.
 * A new instance tunes inertia rate, the RTAT item and the notch filter, runs steps 3 and 4, and
 * uses Balance with a stability margin of 100.
 */
using System.Collections.Generic;
using SampleProject.Model.ParameterSettings;
using SampleProject.ViewModel;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// A7標準調整の設定（動作条件、調整項目、目標値）
    /// </summary>
    public class A7TuningPreference : ViewModelBase
    {
        /// <summary>整定時間を数え始める条件（値はアンプへ書く値）</summary>
        public enum SettingTimeCountConditionType
        {
            /// <summary>
            /// Members take the values 0 and 1 in declaration order, so reordering them changes the
            /// number each one stands for.
            /// </summary>
            Started,
            Finished,
        }

        /// <summary>安定余裕の選び方（表示の並び順）</summary>
        public enum StabilityMarginTypes
        {
            /// <summary>
            /// Values 0 to 3 follow the declaration order, and a new preference starts at Balance
            /// (1).
            /// </summary>
            Response,
            Balance,
            Stability,
            Manual,
        }

        #region 動作条件
        /// <summary>上位コントローラで動かすか</summary>
        public bool UseUpperController { get; set; }
        /// <summary>移動量</summary>
        public int Movement { get; set; }
        /// <summary>移動範囲の上限</summary>
        public int MovementMax { get; set; }
        /// <summary>移動範囲の下限</summary>
        public int MovementMin { get; set; }
        /// <summary>最高速度</summary>
        public short MaxSpeed { get; set; }
        /// <summary>加減速時間</summary>
        public short AccelerationTime { get; set; }
        /// <summary>待ち時間</summary>
        public short WaitTime { get; set; }
        /// <summary>調整時の許容最高速度</summary>
        public short AdjustAcceleration { get; set; }
        /// <summary>調整時の許容最大トルク</summary>
        public short AdjustTorqueLimit { get; set; }
        /// <summary>調整のJOG速度</summary>
        public short AdjustJogSpeed { get; set; }
        /// <summary>調整のJOG加減速時間</summary>
        public short AdjustJogTime { get; set; }
        /// <summary>前動作をするか</summary>
        public bool IsPrefixMovement { get; set; }
        /// <summary>復帰動作をするか</summary>
        public bool IsReturnMovement { get; set; }
        #endregion

        #region 目標
        /// <summary>位置決め完了幅</summary>
        public int PositioningFinishRange { get; set; }
        /// <summary>目標整定時間</summary>
        public short TargetSettingTime { get; set; }
        /// <summary>整定時間を数え始める条件</summary>
        public SettingTimeCountConditionType SettingTimeCountCondition { get; set; }
        /// <summary>許容オーバーシュート量</summary>
        public short PermitOverShoot { get; set; }
        /// <summary>許容振動レベル</summary>
        public short OscillationRestraintLevel { get; set; }
        /// <summary>安定余裕</summary>
        public short StabilityMargin { get; set; } = 100;
        /// <summary>安定余裕の選び方</summary>
        public StabilityMarginTypes StabilityMarginType { get; set; } = StabilityMarginTypes.Balance;
        /// <summary>調整開始の設定</summary>
        public short StartingPara { get; set; }
        #endregion

        #region 調整項目
        /// <summary>
        /// Only this item, IsRTAT and IsNotchFilter start enabled; every other tuning item starts
        /// off.
        /// </summary>
        public bool IsInertiaRate { get; set; } = true;
        public bool IsUnbalancedLoad { get; set; }
        public bool IsDynamicFriction { get; set; }
        public bool IsViscousFriction { get; set; }
        public bool IsRTAT { get; set; } = true;
        public bool IsRTATFF { get; set; }
        public bool IsLoadChangeRestraint { get; set; }
        public bool IsNotchFilter { get; set; } = true;
        /// <summary>
        /// Setting either damping filter flag makes IsDamping true.
        /// </summary>
        public bool IsDamping1Filter { get; set; }
        public bool IsDamping2Filter { get; set; }
        /// <summary>制振フィルタのどちらかを調整するか</summary>
        public bool IsDamping => this.IsDamping1Filter || this.IsDamping2Filter;
        /// <summary>FITゲインを使うか</summary>
        public bool IsEnableFitGain { get; set; }
        /// <summary>ステップ3（負荷特性推定）を実行するか</summary>
        public bool IsExecStep3 { get; set; } = true;
        /// <summary>ステップ4（周波数特性測定）を実行するか</summary>
        public bool IsExecStep4 { get; set; } = true;
        #endregion

        /// <summary>調整前のパラメータ</summary>
        public List<Parameter> BackupParameters { get; set; } = new List<Parameter>();
        /// <summary>終了時にパラメータを元に戻すか</summary>
        public bool RecoveryParameter { get; set; }
    }
}
