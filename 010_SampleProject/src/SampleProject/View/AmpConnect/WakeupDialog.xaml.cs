/*
 * Code-behind for the wakeup dialog page. On load it makes the hosting window fit its height to
 * the content. On each selection change it copies the chosen DeviceSelectorItem entries into
 * WakeupDialogVm and runs that view model's selection-changed command.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;
using System.Linq;
using SampleProject.ViewModel.AmpConnect;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.View.AmpConnect {
    /// <summary>
    /// WakeupDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class WakeupDialog : Page {

        public WakeupDialog() {
            InitializeComponent();
        }

        /// <summary>
        /// 初期化が完了したときの処理。
        /// </summary>
        /// <param name="sender">イベント発生元。</param>
        /// <param name="e">発生したイベント。</param>
        void DialogWindow_Loaded(object sender, RoutedEventArgs e) {
            // ウィンドウを取得し、高さをコンテンツに合わせるよう変更する。
            Window window = TreeHelper.FindVisualParent<Window>(this);
            // Only height follows the content; width stays as the window set it.
            window.SizeToContent = SizeToContent.Height;
        }

        /// <summary>
        /// 選んだアンプをViewModelに渡す
        /// </summary>
        void Items_SelectionChanged(object sender, SelectionChangedEventArgs e) {
            var vm = (WakeupDialogVm)DataContext;
            // OfType drops selected entries that are not DeviceSelectorItem, and ToList hands the
            // view model a new list rather than the live SelectedItems collection.
            vm.SelectedItems = items.SelectedItems.OfType<DeviceSelectorItem>().ToList();
            // Runs with a null parameter, after SelectedItems has been assigned.
            vm.SelectedItemChangedCommand.Execute(null);
        }
    }
}
