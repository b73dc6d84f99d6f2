using Gantry.ViewModel.Dialogs;
using System;
using System.Windows;

namespace Gantry.View.Dialogs
{
    /// <summary>
    /// 差分一覧確認ダイアログ: shows where the two axes' parameters and objects differ; its result
    /// tells the caller whether to go on.
    /// </summary>
    public partial class DifferenceListDialog : Window
    {
        public DifferenceListDialog()
        {
            InitializeComponent();

            var vm = DataContext as DifferenceListDialogVm;
            if (vm != null)
            {
                // The VM closes the dialog through DialogResult, so it needs the window.
                vm.View = this;
                vm.CloseWindowEvent += CloseWindow;
            }
        }

        private void CloseWindow(object sender, EventArgs e)
        {
            // Setting DialogResult has already closed a modal dialog.
            if (IsVisible)
            {
                Close();
            }
        }
    }
}
