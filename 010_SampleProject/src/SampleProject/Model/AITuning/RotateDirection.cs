namespace SampleProject.Model.AITuning
{
    /// <summary>有効回転方向</summary>
    public enum RotateDirection
    {
        /// <summary>停止</summary>
        Stop,
        /// <summary>ＣＣＷ</summary>
        CCW,
        /// <summary>ＣＷ</summary>
        CW
    }
}
