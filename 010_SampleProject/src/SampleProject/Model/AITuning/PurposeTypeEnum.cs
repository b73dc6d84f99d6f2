namespace SampleProject.Model.AITuning
{
    /// <summary>目的種別</summary>
    public enum PurposeTypeEnum
    {
        /// <summary>詳しく調整する</summary>
        Detail,
        /// <summary>発振点を特定する</summary>
        Locationg,
    }
}
