namespace SampleProject.Model.A7PostAutoTuning
{
    /// <summary>
    /// A7PostAutoTuning control mode
    /// </summary>
    public enum A7PostAutoTuningControlMode
    {
        /// <summary>
        /// Standard
        /// </summary>
        Standard,

        /// <summary>
        /// Two-DOF Control
        /// </summary>
        TwoDOF,

        /// <summary>
        /// Two-DOF Control(Sync parameter)
        /// </summary>
        TwoDOFSync
    }
}
