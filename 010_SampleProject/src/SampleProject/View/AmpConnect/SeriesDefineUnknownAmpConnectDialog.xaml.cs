/*
 * Code-behind for the dialog that handles amplifiers of unknown series. A combo box change passes
 * the selected grid row to the view model and then refreshes whether the fix command is enabled.
 */
using System.Windows.Controls;
using SolveRex.CustomControls;
using SampleProject.ViewModel.AmpConnect;

namespace SampleProject.View.AmpConnect {
    /// <summary>
    /// SeriesDefineUnknownAmpConnectDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SeriesDefineUnknownAmpConnectDialog : Page {

        public SeriesDefineUnknownAmpConnectDialog() {
            InitializeComponent();
        }

        /// <summary>
        /// SelectionChanged
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            var context = DataContext as SeriesDefineUnknownAmpConnectDialogVm;
            // The grid row index is passed as it is, which is -1 when no row is selected, and the
            // fix command state is refreshed after it.
            context?.UpdateSameProduct(DataGrid.SelectedIndex);
            context?.UpdateFixCommandEnable();
        }
    }
}
