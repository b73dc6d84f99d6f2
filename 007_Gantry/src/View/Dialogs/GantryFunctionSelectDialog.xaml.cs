using Gantry.ViewModel.Dialogs;
using Minas6Tools.Common;
using System;
using System.Windows;

namespace Gantry.View.Dialogs
{
    /// <summary>
    /// 軸機能選択ダイアログ: torque (adjustment) or position (laser interferometer) for the pair.
    /// </summary>
    public partial class GantryFunctionSelectDialog : Window
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="axis1">軸1（オンライン以外ではnull）</param>
        public GantryFunctionSelectDialog(Device axis1)
        {
            InitializeComponent();

            var vm = DataContext as GantryFunctionSelectDialogVm;
            if (vm != null)
            {
                // Setting Axis1 picks the default function of its product.
                if (axis1 != null)
                {
                    vm.Axis1 = axis1;
                }
                vm.CloseWindowEvent += CloseWindow;
            }
        }

        private void CloseWindow(object sender, EventArgs e)
        {
            Close();
        }
    }
}
