namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>状態</summary>
    public enum A7TuningStatus
    {
        /// <summary>停止</summary>
        Stop,

        /// <summary>異常加速度出力中</summary>
        Step2,

        /// <summary>イナーシャ・摩擦計測中</summary>
        Step3,

        /// <summary>減速中</summary>
        Step4,

        /// <summary>再加速中</summary>
        Step5,

        /// <summary>慣性補正待機中</summary>
        Step6_1,

        /// <summary>イニシャルチューニング中</summary>
        Step6_2,

        /// <summary>完了</summary>
        Complete,

        /// <summary>エラー</summary>
        Error,
    }
}
