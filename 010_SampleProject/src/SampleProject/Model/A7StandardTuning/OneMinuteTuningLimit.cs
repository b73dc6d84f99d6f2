namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// 1分で調整LIMITS値
    /// </summary>
    public class OneMinuteTuningLimit
    {
        /// <summary>
        /// 1分で調整LIMITS値 Constructor.
        /// </summary>
        /// <param name="entity">1分で調整LIMITS値 Entity.</param>
        /// <see cref="SampleProject.Model.Entity.OneMinuteTuningLimitsEntity"/>
        public OneMinuteTuningLimit(Model.Entity.OneMinuteTuningLimitsEntity entity)
        {
            // Copies the entity's fields one by one. The entity must not be null, and the object
            // keeps no reference to it.
            Id = entity.Id;
            Label = entity.Label;
            Value = entity.Value;
        }

        /// <summary>
        /// ID
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 名称
        /// </summary>
        public string Label { get; set; }

        /// <summary>
        /// 値
        /// </summary>
        public int Value { get; set; }
    }
}
