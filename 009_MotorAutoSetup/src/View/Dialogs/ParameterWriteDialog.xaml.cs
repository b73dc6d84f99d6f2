/*
 * Opens the parameter write window at least 550 by 340, 640 high, with its width taken from its
 * content. If the DataContext is a ParameterWriteDialogVm, the view model controls the window
 * through four events: close it, show a splash with a message, close that splash, and bring the
 * window to the front. The splash is held in a field from the show request until the close
 * request, so a close request needs an earlier show request.
 */
using System;
using System.Windows;
using SolveRex.Dialogs;
using MotorAutoSetup.ViewModel;
using MotorAutoSetup.ViewModel.Dialogs;

namespace MotorAutoSetup.View.Dialogs
{
    /// <summary>
    /// ParameterWriteDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterWriteDialog : Window
    {
        /// <summary>
        /// Set only by ShowSplashDialog and read by CloseSplashDialog; a second show request before
        /// a close replaces the reference to the first splash.
        /// </summary>
        private SplashDialog splashDialog;
        public ParameterWriteDialog()
        {
            InitializeComponent();

            // 最低横幅設定
            this.MinWidth = 550;

            // 最低高さ設定
            this.MinHeight = 340;

            // 高さ
            this.Height = 640;

            // 表示時の横幅指定を内容に依存
            SizeToContent = SizeToContent.Width;

            // ViewModelのイベント設定
            if (DataContext is ParameterWriteDialogVm vm)
            {
                // ダイアログの Close 要求
                vm.CloseWindowEvent += CloseWindow;

                // スプラッシュダイアログ出力 要求
                vm.ShowSplashDialogEvent += ShowSplashDialog;

                // スプラッシュダイアログ Close 要求
                vm.CloseSplashDialogEvent += CloseSplashDialog;

                // ダイアログアクティブ
                vm.ActiveDialogEvent += ActiveWindow;

            }
        }

        /// <summary>
        /// ダイアログ Close
        /// </summary>
        private void CloseWindow(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// スプラッシュダイアログ　出力
        /// </summary>
        private void ShowSplashDialog(object sender, ShowMessageArgs args)
        {
            // スプラッシュ作成
            splashDialog = new SplashDialog(this);

            //前面に表示する文字列を指定して、スプラッシュ表示
            splashDialog.Show(message: args.Message);
        }

        /// <summary>
        /// スプラッシュダイアログ　Close
        /// </summary>
        private void CloseSplashDialog(object sender, EventArgs args)
        {
            // Closes whichever splash the last show request created.
            splashDialog.Close();
        }

        /// <summary>
        /// ダイアログ アクティブ
        /// </summary>
        private void ActiveWindow(object sender, EventArgs e)
        {
            Activate();
        }
    }
}
