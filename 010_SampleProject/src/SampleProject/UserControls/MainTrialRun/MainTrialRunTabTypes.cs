namespace SampleProject.UserControls.MainTrialRun
{
    /// <summary>
    /// 試運転タブのタブの種別
    /// </summary>
    public enum MainTrialRunTabTypes
    {
        /// <summary>
        /// 試運転
        /// </summary>
        TrialRun,

        /// <summary>
        /// Z相
        /// </summary>
        Zphase,
    }
}
