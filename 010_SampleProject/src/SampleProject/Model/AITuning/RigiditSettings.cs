namespace SampleProject.Model.AITuning
{
    /// <summary>適用剛性のセット設定</summary>
    public enum RigiditSettings
    {
        /// <summary>Pr0.03をセット</summary>
        Pr0_03,
        /// <summary>Pr0.27をセット</summary>
        Pr0_27 = 2,
        /// <summary>Pr0.27、Pr0.28をセット</summary>
        Pr0_27andPr0_28
    }
}
