using SampleProject.Model.ParameterSettings;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// Link between a parameter grid and the programmer keypad, exposing the parameter selected in
    /// the numeric box.
    /// </summary>
    internal interface IProgrammerKeypad
    {
        Parameter NumericBoxSelectedParameter { get; set; }
        bool GetProgrammerKeypadEnabed();
    }
}
