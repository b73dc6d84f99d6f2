namespace SampleProject.View.AITuning
{
    /// <summary>項目の比較結果</summary>
    public enum CompareResult
    {
        /// <summary> 未確認</summary>
        NoCompare = 0,

        /// <summary> 同じ内容</summary>
        Same,
        
        /// <summary> 異なる内容</summary>
        Differ
    }
}
