/*
 * Page view model holding one bindable value, the width of a grid's left column, which raises
 * change notification when set.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.Setup
{
    /// <summary>表示画面/仕様のプロパティ</summary>
    internal class WarningLevelPageVm : PageVmBase
    {
        // --- Properties ---
        /// <summary>取得/設定：Gridの左列幅</summary>
        public GridLength GridColWidthLeft
        {
            get { return gridColWidthLeft; }
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }
        /// <summary>
        /// Starts as GridLength.Auto, so the column sizes to its content until a width is assigned.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
    }
}
