/*
 * Shows a dialog view model inside a window by wrapping it in a DialogWindowVm as DataContext. The
 * window can be resized only when the Maximize flag is among the requested title-bar buttons;
 * otherwise it can only be minimized.
 */
using System.Windows;
using SolveRex.TitleBar;
using SampleProject.ViewModel;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.View
{
    /// <summary>
    /// ダイアログのViewModelを表示するウィンドウ（表示するボタンで大きさを変えられるかを決める）
    /// </summary>
    public partial class DialogWindow : Window
    {
        public DialogWindow(DialogVmBase dialogVm, ButtonVisibility buttons)
        {
            this.DataContext = new DialogWindowVm { DialogPageVm = dialogVm };
            this.InitializeComponent();
            this.ResizeMode = buttons.HasFlag(ButtonVisibility.Maximize) ? ResizeMode.CanResize : ResizeMode.CanMinimize;
        }
    }
}
