namespace SampleProject.Model.AITuning
{
    /// <summary>抽出要因の入力形態</summary>
    public enum InputMethodEnum
    {
        /// <summary>上位コントローラからの入力</summary>
        UpperController,
        /// <summary>本図チューニング機能の試運転</summary>
        TrialRun,
    }

    /// <summary>状態</summary>
    public enum JudgeTargetEnum
    {
        /// <summary>サーボデータ</summary>
        ServoData,
        /// <summary>バイナリ信号</summary>
        AnalogSensor,
    }

    /// <summary>状態</summary>
    public enum JudgeTypeEnum
    {
        /// <summary>時間判定</summary>
        JudgeTime,
        /// <summary>個数判定(サイクル単位)</summary>
        ActuatingCycle,
    }
}
