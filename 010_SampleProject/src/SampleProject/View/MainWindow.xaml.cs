/*
 * Code-behind for the main window. It loads the XAML and, on each selection change in the device
 * tree, passes the selected items that implement IDeviceTreeItem to MainWindowVm as a new list.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel;

namespace SampleProject.View
{
    /// <summary>
    /// メインウィンドウ（MainWindowVm を表示する）
    /// </summary>
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// デバイスツリーで選んだ項目をViewModelに渡す
        /// </summary>
        private void DeviceTree_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ((MainWindowVm)this.DataContext).SelectedDeviceItems = this.deviceTree.SelectedItems.OfType<IDeviceTreeItem>().ToList();
        }
    }
}
