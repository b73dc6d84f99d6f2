namespace SampleProject.Model.ElectronicGear
{
    /// <summary>
    /// 関連パラメータの種別。
    /// 外部モジュール(XAML)から参照するため、
    /// 列挙子の名称は変更しないこと。
    /// </summary>
    public enum RelatedParameterType
    {
        /// <summary>制御モード</summary>
        ControlMode = 0,

        /// <summary>制御周期</summary>
        CycleTime = 1,

        /// <summary>エンコーダ分解能</summary>
        EncoderIncrements = 2,

        /// <summary>速度指令入力1回転当たりの分解能</summary>
        PulseParRev = 3,

        /// <summary>電子ギア比（分母）</summary>
        Denominator = 4,

        /// <summary>電子ギア比（１番目の分子）</summary>
        FirstNumerator = 5,

        /// <summary>電子ギア比（２番目の分子）</summary>
        SecondNumerator = 6,

        /// <summary>電子ギア比（３番目の分子）</summary>
        ThirdNumerator = 7,

        /// <summary>電子ギア比（４番目の分子）</summary>
        FourthNumerator = 8,

        /// <summary>制御周期設定</summary>
        CycleSetting = 9,

        /// <summary>制御周期拡張設定</summary>
        CycleExpansionSetting = 10,

        /// <summary>モータ回転速度</summary>
        MotorRevolutions = 11,

        /// <summary>モータ軸回転速度</summary>
        MotorShaftRevolutions = 12,

        /// <summary>駆動軸回転速度</summary>
        DrivingShaftRevolutions = 13,

        /// <summary>移動量</summary>
        Feed = 14,

        /// <summary>移動量駆動軸回転速度</summary>
        FeedDrivingShaftRevolutions = 15
    }
}
