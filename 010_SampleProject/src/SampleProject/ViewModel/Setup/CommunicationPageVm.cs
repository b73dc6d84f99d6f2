/*
 * Backs the communication setup page. It exposes only GridColWidthLeft, a column width that starts
 * at GridLength.Auto and raises PropertyChanged through the base class helper on every assignment.
 */
using SolveRex.ViewModel;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Windows;

namespace SampleProject.ViewModel.Setup
{
    /// <summary>
    /// 通信のビューモデル
    /// </summary>
    class CommunicationPageVm : PageVmBase
    {

        private GridLength gridColWidthLeft = GridLength.Auto;
        public GridLength GridColWidthLeft
        { 
            get => gridColWidthLeft;
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }

        public CommunicationPageVm()
        {
        }

    }
}
