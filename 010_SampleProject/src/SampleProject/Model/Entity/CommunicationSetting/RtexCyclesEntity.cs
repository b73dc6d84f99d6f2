namespace SampleProject.Model.Entity.CommunicationSetting
{
    /// <summary>
    /// RTEX通信周期定義情報
    /// </summary>
    public class RtexCyclesEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>
        /// 通信周期を更新周期で割った値
        /// </summary>
        public string CycleDividedByUpdateCycle { get; set; }

        /// <summary>
        /// 通信周期
        /// PnF06
        /// </summary>
        public int Cycle { get; set; }

        /// <summary>
        /// 更新周期
        /// pnA15
        /// </summary>
        public int UpdateCycle { get; set; }

        /// <summary>
        /// 残り通信周期
        /// PnF07
        /// </summary>
        public int CycleExt { get; set; }
    }
}
