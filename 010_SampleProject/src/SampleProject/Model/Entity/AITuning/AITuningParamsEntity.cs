namespace SampleProject.Model.Entity.AITuning
{
    /// <summary>
    /// Links a parameter ID to the AI tuning type it belongs to.
    /// </summary>
    public class AITuningParamsEntity
    {
        /// <summary>
        /// パラメータID
        /// </summary>
        public int ParameterId { get;set; }

        /// <summary>
        /// AIチューニングタイプ
        /// </summary>
        public int AITuningType { get;set; }
    }
}
