namespace SampleProject.Model
{
    /// <summary>
    /// 【A7調整用保存データ】
    /// </summary>
    public class A7StandardAdjustmentData
    {
        /// <summary>
        /// 剛性テーブル値
        /// </summary>
        public int Rigidity { get; set; }

        /// <summary>
        /// 調整モード
        /// </summary>
        public int Mode { get; set; }

        /// <summary>
        /// テスト番号
        /// </summary>
        public int TestNo { get; set; }

        /// <summary>
        /// 整定時間
        /// </summary>
        public int StabilizationTime { get; set; }

        /// <summary>
        /// 定常偏差
        /// </summary>
        public int CoinNum { get; set; }

        /// <summary>
        /// 整定時閾値以上割合
        /// </summary>
        public int StabilizationOverInpNum { get; set; }

        /// <summary>
        /// 定常偏差平均値
        /// </summary>
        public int CoinNum2 { get; set; }

        /// <summary>
        /// 振動レベル
        /// </summary>
        public int OscingLevel { get; set; }

        /// <summary>
        /// 負荷率
        /// </summary>
        public int LoadRatio { get; set; }

        /// <summary>
        /// タクト時間
        /// </summary>
        public int TactTime { get; set; }

        /// <summary>
        /// 運転時間
        /// </summary>
        public int CommandTime { get; set; }

        /// <summary>
        /// ゼロ速度検出回数
        /// </summary>
        public int ZeroSpeedNum { get; set; }

        /// <summary>
        /// 指令速度（最大値）
        /// </summary>
        public int CommandSpeedMax { get; set; }

        /// <summary>
        /// 指令速度（最小値）
        /// </summary>
        public int CommandSpeedMin { get; set; }

        /// <summary>
        /// 実速度（最大値）
        /// </summary>
        public int MotorSpeedMax { get; set; }

        /// <summary>
        /// 実速度（最小値）
        /// </summary>
        public int MotorSpeedMin { get; set; }

        /// <summary>
        /// トルク（最大値）
        /// </summary>
        public int TorqueMax { get; set; }

        /// <summary>
        /// トルク（最小値）
        /// </summary>
        public int TorqueMin { get; set; }

        /// <summary>
        /// 位置偏差（最大値）
        /// </summary>
        public int PositionDeviationMax { get; set; }

        /// <summary>
        /// 位置偏差（最小値）
        /// </summary>
        public int PositionDeviationMin { get; set; }

        /// <summary>
        /// 慣性比
        /// </summary>
        public int InertiaRatio { get; set; }

        /// <summary>
        /// 偏芯負荷
        /// </summary>
        public int UnbalancedLoad { get; set; }

        /// <summary>
        /// クーロン摩擦トルク
        /// </summary>
        public int DynamicFrictionTorque { get; set; }

        /// <summary>
        /// 粘性摩擦トルク直線近似切片
        /// </summary>
        public int ViscousFrictionTorque { get; set; }

        /// <summary>
        /// 共振周波数
        /// </summary>
        public int ResonanceFrequency { get; set; }

        /// <summary>
        /// 振動周波数
        /// </summary>
        public int VibrationFrequency { get; set; }

        /// <summary>
        /// 微振動レベル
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
    }
}
