/*
 * Passes files dropped on the gain tuning page to the view model's DropParameterFile.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.Pages;

namespace SampleProject.View.Pages
{
    /// <summary>
    /// GainTuningA7Page.xaml の相互作用ロジック
    /// </summary>
    public partial class GainTuningA7Page : Page
    {
        public GainTuningA7Page()
        {
            InitializeComponent();
        }

        private void PresetPreviewDrop(object sender, DragEventArgs e)
        {
            // Non-file drops and empty path lists are ignored, so the view model always gets at
            // least one path.
            if (!e.Data.GetDataPresent(DataFormats.FileDrop)) return;

            var filePaths = (string[])e.Data.GetData(DataFormats.FileDrop);
            if (filePaths.Length == 0) return;

            ((GainTuningA7PageVm)DataContext).DropParameterFile(filePaths);
        }
    }
}
