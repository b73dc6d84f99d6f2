namespace SampleProject.ViewModel.Setup
{
    /// <summary>
    /// Each value names one step of the setup wizard.
    /// </summary>
    public enum SetupPageTypes
    {
        Top,
        MotorSetup,
        ControlMode,
        CommandInput,
        Communication,
        ElectricGear,
        StopSequence,
        PinAssignment,
        WarningLevel,
    }

}
