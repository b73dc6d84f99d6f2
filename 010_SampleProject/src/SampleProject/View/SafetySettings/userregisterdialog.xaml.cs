/*
 * On load, sizes the enclosing Window to a fixed 450 by 300 and uses the same values as its
 * minimum. On each password change, it hands the PasswordBox text to the UserRegisterDialogVm
 * through UpdatePasswordFromView, because PasswordBox.Password is not a dependency property and
 * cannot be bound in XAML.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;
using SampleProject.ViewModel.SafetySettings;

namespace SampleProject.View.SafetySettings
{
    /// <summary>
    /// UserRegisterDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class UserRegisterDialog
    {
        public UserRegisterDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var parent = TreeHelper.FindVisualParent<Window>(this);
            parent.SizeToContent = SizeToContent.Manual;
            parent.Width = 450;
            parent.Height = 300;
            parent.MinWidth = 450;
            parent.MinHeight = 300;
        }

        private void PasswordBox_PasswordChanged(object sender, RoutedEventArgs e)
        {
            // Does nothing when the DataContext is not a UserRegisterDialogVm, so no password
            // reaches the view model then.
            if (DataContext is UserRegisterDialogVm vm)
            {
                if (sender is PasswordBox passwordBox) 
                {
                    vm.UpdatePasswordFromView(passwordBox.Password); 
                }
            }

        }
    }
}
