namespace SampleProject.Model.Entity
{
    /// <summary>
    /// GainTable情報を保持するエンティティです。
    /// </summary>
    public class GainTableEntity
    {
        /// <summary>
        /// ID を取得または設定します
        /// </summary>
        public int ID { get; set; }
        /// <summary>
        /// Rtat InitialValueを取得または設定します
        /// </summary>
        public long Rtat { get; set; }
        /// <summary>
        /// Stiffness InitialValueを取得または設定します
        /// </summary>
        public long Stiffness { get; set; }
        /// <summary>
        /// FirstLoopGain InitialValueを取得または設定します
        /// </summary>
        public long FirstLoopGain { get; set; }
        /// <summary>
        /// SpeedLoopGain InitialValueを取得または設定します
        /// </summary>
        public long SpeedLoopGain { get; set; }
        /// <summary>
        /// VelocityIntegration InitialValueを取得または設定します
        /// </summary>
        public long VelocityIntegration { get; set; }
        /// <summary>
        /// TorqueFilter InitialValueを取得または設定します
        /// </summary>
        public long TorqueFilter { get; set; }
        /// <summary>
        /// SecondPositionLoopGain InitialValueを取得または設定します
        /// </summary>
        public long SecondPositionLoopGain { get; set; }
        /// <summary>
        /// SecondVelocityLoopGain InitialValueを取得または設定します
        /// </summary>
        public long SecondVelocityLoopGain { get; set; }
        /// <summary>
        /// SecondVelocityLoopIntegrationTimeConstant InitialValueを取得または設定します
        /// </summary>
        public long SecondVelocityLoopIntegrationTimeConstant { get; set; }
        /// <summary>
        /// SecondTorqueFilterTimeConstant InitialValueを取得または設定します
        /// </summary>
        public long SecondTorqueFilterTimeConstant { get; set; }
        /// <summary>
        /// LoadChangeCompensationFilter InitialValueを取得または設定します
        /// </summary>
        public long LoadChangeCompensationFilter { get; set; }
        /// <summary>
        /// Stan_PositionalCommandSmoothingFilterLow InitialValueを取得または設定します
        /// </summary>
        public long Stan_PositionalCommandSmoothingFilterLow { get; set; }
        /// <summary>
        /// Stan_PositionalCommandSmoothingFilterHigh InitialValueを取得または設定します
        /// </summary>
        public long Stan_PositionalCommandSmoothingFilterHigh { get; set; }
        /// <summary>
        /// Stan_TuningFilter InitialValueを取得または設定します
        /// </summary>
        public long Stan_TuningFilter { get; set; }
        /// <summary>
        /// Stan_LoadChangeCompensationFilter InitialValueを取得または設定します
        /// </summary>
        public long Stan_LoadChangeCompensationFilter { get; set; }
        /// <summary>
        /// Sync_TuningFilter InitialValueを取得または設定します
        /// </summary>
        public long Sync_TuningFilter { get; set; }
        /// <summary>
        /// Sync_LoadChangeCompensationFilter InitialValueを取得または設定します
        /// </summary>
        public long Sync_LoadChangeCompensationFilter { get; set; }
        /// <summary>
        /// Sync_FirstLoopGain InitialValueを取得または設定します
        /// </summary>
        public long Sync_FirstLoopGain { get; set; }
        /// <summary>
        /// Sync_LoadChangeCompensationFilterRt6 InitialValueを取得または設定します
        /// </summary>
        public long Sync_LoadChangeCompensationFilterRt6 { get; set; }
        /// <summary>
        /// TorqueCompensationFrequencLow InitialValueを取得または設定します
        /// </summary>
        public long TorqueCompensationFrequencLow { get; set; }
        /// <summary>
        /// TorqueCompensationFrequencHigh InitialValueを取得または設定します
        /// </summary>
        public long TorqueCompensationFrequencHigh { get; set; }
    }
}
