/*
 * Code-behind for a write page that sizes its host window on load, searching for any Window rather
 * than a DialogWindow.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// ParameterWriteDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterWriteDialog : Page
    {
        public ParameterWriteDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var Parent = TreeHelper.FindVisualParent<Window>(this);
            Parent.MinWidth = 550;
            Parent.MinHeight = 340;
            Parent.Height = 640;
            // Only the width tracks the content, so the 640 height set above is kept while the
            // width fits the page, never below 550.
            Parent.SizeToContent = SizeToContent.Width; // Preview Editorで Width、Height指定された場合に影響が無いように対応
        }
    }
}
