/*
 * Page view model for the motor setup step. Its only state is the width of the view's left grid
 * column, which starts as Auto and raises a change notification when set.
 */
using SolveRex.Utilities;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System.Windows;

namespace SampleProject.ViewModel.Setup
{
    internal class MotorSetupPageVm : PageVmBase
    {
        public MotorSetupPageVm()
        {
        }

        private GridLength gridColWidthLeft = GridLength.Auto;

        public GridLength GridColWidthLeft
        {
            get
            {
                return gridColWidthLeft;
            }
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }
    }
}
