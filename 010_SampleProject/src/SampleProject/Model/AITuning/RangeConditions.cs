namespace SampleProject.Model.AITuning
{
    /// <summary>搭載条件・ハードウェア条件</summary>
    public enum RangeConditions
    {
        /// <summary>条件無し</summary>
        NoConditional,
        /// <summary>条件1</summary>
        UseCondition_1,
        /// <summary>条件2</summary>
        UseCondition_2,
        /// <summary>条件3</summary>
        UseCondition_3
    }
}
