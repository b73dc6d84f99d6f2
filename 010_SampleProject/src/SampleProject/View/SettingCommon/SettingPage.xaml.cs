/*
 * Hosts a frame of setting pages: history navigation inside the frame is blocked, the shown page
 * is told once it has rendered, and dropped files are passed to the SettingPageVm data context.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;
using SampleProject.ViewModel.SettingCommon;
using System.Windows.Navigation;

namespace SampleProject.View.SettingCommon {
    /// <summary>
    /// SettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class SettingPage : Page {
        public SettingPage() {
            InitializeComponent();
        }

        /// <summary>
        /// Only Back, Forward and Refresh are cancelled, so new navigations can still switch pages
        /// in the frame.
        /// </summary>
        private void CurrentFrame_Navigating(object sender, NavigatingCancelEventArgs e) {
            // フレーム内遷移を禁止する
            if(e.NavigationMode == NavigationMode.Back ||
               e.NavigationMode == NavigationMode.Forward ||
               e.NavigationMode == NavigationMode.Refresh) {
                e.Cancel = true;
            }
        }
        private void CurrentFrame_ContentRendered(object sender, EventArgs e) {
            //ページ上の初期フォーカスの設定
            var settingPageVM = currentFrame.Content as ISettingPage;
            // Frame content that does not implement ISettingPage gets no callback.
            if(settingPageVM != null){
                settingPageVM.ContentRendered();
            }
        }

        private void File_PreviewDrop(object sender, DragEventArgs e) {
            if(!e.Data.GetDataPresent(DataFormats.FileDrop)) {
                return;
            }

            // Dropped paths arrive as a string array, and DataContext must be a SettingPageVm for
            // the cast below to succeed.
            string[] dropFiles = (string[])e.Data.GetData(DataFormats.FileDrop);
            if(dropFiles.Length == 0) {
                //ファイルが空だったら何もしない
                return;
            }

            ((SettingPageVm)DataContext).DropFile(dropFiles);
        }
    }
}
