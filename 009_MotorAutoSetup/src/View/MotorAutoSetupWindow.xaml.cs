using MotorAutoSetup.ViewModel;
using SolveRex;
using SolveRex.Dialogs;
using System.Windows;

namespace MotorAutoSetup.View
{
    /// <summary>
    /// The motor auto-setup window: the common buttons on the left, the tuning result and step
    /// pages on the right. It shows the message and splash dialogs its view model asks for.
    /// </summary>
    public partial class MotorAutoSetupWindow : Window
    {
        private SplashDialog splashDialog;

        public MotorAutoSetupWindow()
        {
            InitializeComponent();

            if (DataContext is MotorAutoSetupWindowVm vm)
            {
                vm.View = this;
                vm.ShowMessageDialogEvent += (s, args) => args.Result = MessageDialog.ShowDialog(args.Type, args.Message, this);
                vm.ShowSplashDialogEvent += (s, args) =>
                {
                    splashDialog = new SplashDialog(this);
                    splashDialog.Show(args.Message);
                };
                vm.CloseSplashDialogEvent += (s, args) => splashDialog?.Close();
            }
        }
    }
}
