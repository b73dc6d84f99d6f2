namespace Minas6Tools.Drivers
{
    /// <summary>接続結果</summary>
    public enum ConnectResults
    {
        Ok,
        AlreadyConnected,
        Error,
        // Search and the gantry dialog read a successful connect under these names.
        Success = Ok,
        OK = Ok,
    }

    /// <summary>
    /// 回転方向（極性）. The drivers report NotReversal/Reversal/NotSupported; the gantry window
    /// reads the same values under its own names, and stores Normal as 0 and Invert as 1.
    /// </summary>
    public enum PolarityTypes
    {
        NotReversal = 0,
        Reversal = 1,
        NotSupported = 2,
        Normal = NotReversal,
        Positive = NotReversal,
        Plus = NotReversal,
        Invert = Reversal,
        Negative = Reversal,
        Minus = Reversal,
        Both = NotSupported,
        Error = NotSupported,
    }

    /// <summary>
    /// アラーム状態. The gantry window treats the value 0 as the alarm state, so Error comes first.
    /// </summary>
    public enum AlarmStateTypes
    {
        Error = 0,
        Warning,
        Normal,
        Alarm = Error,
    }

    /// <summary>位置決め方式</summary>
    public enum PositioningOption
    {
        Relative,
        Absolute,
    }
}
