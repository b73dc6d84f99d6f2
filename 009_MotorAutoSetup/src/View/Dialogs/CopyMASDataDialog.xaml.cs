using System;
using System.Windows;
using SolveRex.Dialogs;
using System.Diagnostics;
using MotorAutoSetup.Properties;
using MotorAutoSetup.ViewModel;
using MotorAutoSetup.ViewModel.Dialogs;

namespace MotorAutoSetup.View.Dialogs
{
    /// <summary>
    /// CopyMASDataDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class CopyMASDataDialog : Window
    {
        private SplashDialog splashDialog;
        public CopyMASDataDialog()
        {
            InitializeComponent();

            // 初期化時の横幅/高さを設定
            Width = 550;
            Height = 720;

            // ウィンドウサイズ変更不可
            ResizeMode = ResizeMode.NoResize;

            // ViewModelのイベント設定
            if (DataContext is CopyMASDataDialogVm vm)
            {
                // ダイアログの Close 要求
                vm.CloseWindowEvent += CloseWindow;

                // スプラッシュダイアログ出力 要求
                vm.ShowSplashDialogEvent += ShowSplashDialog;

                // スプラッシュダイアログを Close 要求
                vm.CloseSplashDialogEvent += CloseSplashDialog;
            }
        }

        /// <summary>
        /// ダイアログ Close
        /// </summary>
        private void CloseWindow(object sender, EventArgs e)
        {
#if DEBUG
            Debug.WriteLine($"[CopyMASDataDialog][CloseWindow] 実行  {CodeInfoDebugUtil.GetCurrentClass()}.{CodeInfoDebugUtil.GetCurrentMethod()}()");
#endif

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
            splashDialog.Close();
        }
    }
}
