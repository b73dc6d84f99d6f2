/*
 * Hands files dropped on the graph tab control to the view model's DropMesasurementFile.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.Pages;

namespace SampleProject.View.Pages
{
    /// <summary>
    /// MeasurementPage.xaml の相互作用ロジック
    /// </summary>
    public partial class MeasurementPage : Page
    {
        public MeasurementPage()
        {
            InitializeComponent();
        }

        private void GraphTabControl_PreviewDrop(object sender, DragEventArgs e)
        {
            var vm = (MeasurementPageVm)DataContext;
            // Drops are ignored while a measurement is running, and also when the data holds no
            // files or an empty path list.
            if (vm.IsMeasuring) return;

            if (!e.Data.GetDataPresent(DataFormats.FileDrop)) return;

            var filePaths = (string[])e.Data.GetData(DataFormats.FileDrop);
            if (filePaths.Length == 0) return;

            vm.DropMesasurementFile(filePaths);
        }
    }
}
