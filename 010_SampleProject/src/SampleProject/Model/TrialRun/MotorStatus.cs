namespace SampleProject.Model.TrialRun
{
    /// <summary>モータ動作状態</summary>
    public enum MotorStatus
    {
        /// <summary>サーボOFF状態</summary>
        ServoOFF,
        /// <summary>停止状態</summary>
        Stop,
        /// <summary>一時停止状態</summary>
        Pause,
        /// <summary>ジョグ動作状態</summary>
        Jog,
        /// <summary>ステップ動作状態</summary>
        Step,
        /// <summary>往復動作状態</summary>
        RoundTrip,
        /// <summary>位置決め原点復帰</summary>
        PositionReset,
        /// <summary>Z相原点復帰サーボオン状態</summary>
        ServoOnZphase,
        /// <summary>Z相原点復帰状態</summary>
        RunZphase,
        /// <summary>AIステップ動作状態</summary>
        AIStep,
        /// <summary>モータがエラー状態</summary>
        Error,

        // Names the trial-run view models use for the same states (another version of this enum).
        /// <summary>停止状態（Stop と同じ）</summary>
        IDLE = Stop,
        /// <summary>ジョグ動作状態（Jog と同じ）</summary>
        JOG = Jog,
        /// <summary>ステップ一時停止状態（Pause と同じ）</summary>
        StepPause = Pause,
    }
}
