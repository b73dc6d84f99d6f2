/*
 * Empty page view model for the electric gear step that adds nothing to PageVmBase; SetupPageVm
 * builds ElectronicGear.ElectronicGearPageVm for that tab instead.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System.Windows;

namespace SampleProject.ViewModel.Setup
{
    internal class ElectricGearPageVm : PageVmBase
    {
        public ElectricGearPageVm() { }
    }
}
