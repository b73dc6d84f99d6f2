/*
 * Turns pressing and releasing the + and - buttons into starting and stopping a jog run on the
 * JogPageVm in DataContext. OnRunning guards both directions.
 */
using Gantry.ViewModel;
using Gantry.ViewModel.Pages;
using System.Diagnostics.CodeAnalysis;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;


namespace Gantry.View.Pages
{
    /// <summary>
    /// Jog画面
    /// </summary>
    public partial class JogPage : Page
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public JogPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// + ボタンの押下処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">実行時イベント用引数</param>
        private void PositiveButton_MouseDown( object sender, MouseButtonEventArgs e )
        {
            // Starts only when idle, so a press during an active run does nothing; the + button
            // passes 1 to StartExec.
            var vm = DataContext as JogPageVm;
            if ( vm != null && !vm.OnRunning )
            {
                vm.StartExec( 1 );
            }
        }
        
        /// <summary>
        /// + ボタンのマウスアップ処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">実行時イベント用引数</param>
        private void PositiveButton_MouseUp( object sender, MouseButtonEventArgs e )
        {
            // Stops only while running. StopExec takes no direction, so releasing either button
            // stops whichever run is active.
            var vm = DataContext as JogPageVm;
            if ( vm != null && vm.OnRunning )
            {
                vm.StopExec();
            }
        }


        /// <summary>
        /// - ボタンの押下処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">実行時イベント用引数</param>
        private void NegativeButton_MouseDown( object sender, MouseButtonEventArgs e )
        {
            // Same guard as the + press, but passes 0 to StartExec.
            var vm = DataContext as JogPageVm;
            if ( vm != null && !vm.OnRunning )
            {
                vm.StartExec( 0 );
            }
        }
        
        /// <summary>
        /// - ボタンのマウスアップ処理
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">実行時イベント用引数</param>
        private void NegativeButton_MouseUp( object sender, MouseButtonEventArgs e )
        {
            // Mirrors the + release: stops the current run only if one is active.
            var vm = DataContext as JogPageVm;
            if ( vm != null && vm.OnRunning )
            {
                vm.StopExec();
            }
        }
    }
}
