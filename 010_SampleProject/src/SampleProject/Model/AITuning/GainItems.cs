namespace SampleProject.Model.AITuning
{
    /// <summary>ゲイン項目</summary>
    public enum GainItems
    {
        /// <summary>Value of Rtat</summary>
        Rtat,
        /// <summary>Value of Stiffness</summary>
        Stiffness,
        /// <summary>Value of 1stLoopGain</summary>
        FirstLoopGain,
        /// <summary>Value of 2ndSpeedLoopGain</summary>
        SpeedLoopGain,
        /// <summary>Value of 2ndVelocityIntegration</summary>
        VelocityIntegration,
        /// <summary>Value of 2ndFilterTuningSet</summary>
        TorqueFilter,
        /// <summary>Value of 2ndPositionLoopGain(Pr2.44)</summary>
        SecondPositionLoopGain,
        /// <summary>Value of 2ndVelocityLoopGain(Pr2.49)</summary>
        SecondVelocityLoopGain,
        /// <summary>Value of 2ndVelocityLoopIntegrationTimeConstant(Pr2.50)</summary>
        SecondVelocityLoopIntegrationTimeConstant,
        /// <summary>Value of 2ndTorqueFilterTimeConstant(Pr2.51)</summary>
        SecondTorqueFilterTimeConstant,
        /// <summary>Value of Pr2.54:LoadChangeCompensationFilter</summary>
        LoadChangeCompensationFilter,
        /// <summary>Value of Pr5.26:PositionalCommandSmoothingFilter(L)</summary>
        Stan_PositionalCommandSmoothingFilterLow,
        /// <summary>Value of Pr5.26:PositionalCommandSmoothingFilter(H)</summary>
        Stan_PositionalCommandSmoothingFilterHigh,
        /// <summary>Value of Pr0.24:TuningFilter</summary>
        Stan_TuningFilter,
        /// <summary>Value of Pr0.35:LoadChangeCompensationFilter</summary>
        Stan_LoadChangeCompensationFilter,
        /// <summary>Value of TuningFilter</summary>
        Sync_TuningFilter,
        /// <summary>Value of LoadChangeCompensationFilter</summary>
        Sync_LoadChangeCompensationFilter,
        /// <summary>Value of FirstLoopGain</summary>
        Sync_FirstLoopGain,
        /// <summary>Value of 2ndFilterLoadChangeCompensationFilter</summary>
        Sync_LoadChangeCompensationFilterRt6,
        /// <summary>Value of Pr0.24:Low torque compensation frequency limit</summary>
        TorqueCompensationFrequencLow,
        /// <summary>Value of Pr0.24:High torque compensation frequency limit</summary>
        TorqueCompensationFrequencHigh,
    }
}
