/*
 * Code-behind for a page with a navigation Frame and a right-hand grid whose row 0 holds a graph
 * Expander and whose row 2 holds a monitor Expander. After each navigation, the Frame drops its
 * newest back-history entry. Expanding a section makes its row a resizable star row at least 128
 * high. Collapsing a section pins its row at 44. When one section opens, the other row, if it is
 * also open, is reset to 1*, so the two open sections share the height equally.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace SampleProject.View.LoadFluctuationSuppression
{
    /// <summary>
    /// LoadFluctuationSuppressionBasePage.xaml の相互作用ロジック
    /// </summary>
    public partial class LoadFluctuationSuppressionBasePage : Page
    {
        /// <summary>初期化処理</summary>
        public LoadFluctuationSuppressionBasePage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 表示後
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する NavigationEventArgs オブジェクト</param>
        private void CategoryFrame_Navigated(object sender, NavigationEventArgs e)
        {
            // Only a Frame sender is handled; any other sender is ignored.
            if (!(sender is Frame senderFrame)) return;
            // Removes the newest back-history entry after each navigation, so the Frame's history
            // does not grow as categories change.
            senderFrame.NavigationService.RemoveBackEntry();
        }

        /// <summary>グラフ部のExpanderExpandedイベント</summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">イベントデータ</param>
        private void GraphExpander_Expanded(object sender, RoutedEventArgs e)
        {
            // Row 0 becomes resizable: min 128, no max, 1*.
            this.ParentAreaToFree(this.rightGrid.RowDefinitions[0]);
            // 高さ調整を有効化（InVisible→Visible→Collapsedへの変形時の対応）
            var secondRow = this.rightGrid.RowDefinitions[2];
            // An infinite MaxHeight means row 2 is in the open state, so it is given 1* as well;
            // with both rows open, each gets half of the space left over.
            if (double.IsInfinity(secondRow.MaxHeight))
                secondRow.Height = new GridLength(1.0, GridUnitType.Star);
        }

        /// <summary>グラフ部のExpanderCollapsedイベント</summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">イベントデータ</param>
        private void GraphExpander_Collapsed(object sender, RoutedEventArgs e)
        {
            // Row 0 shrinks only when GraphExpander itself is closed, whatever raised the
            // Collapsed event.
            if(this.GraphExpander.IsExpanded == false)
                this.ParentAreaToMinimum(this.rightGrid.RowDefinitions[0]);
        }

        /// <summary>モニタ部のExpanderExpandedイベント</summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">イベントデータ</param>
        private void MonitorExpander_Expanded(object sender, RoutedEventArgs e)
        {
            // Row 2 becomes resizable, mirroring what the graph expander does for row 0.
            this.ParentAreaToFree(this.rightGrid.RowDefinitions[2]);
            // 高さ調整を有効化（InVisible→Visible→Collapsedへの変形時の対応）
            var secondRow = this.rightGrid.RowDefinitions[0];
            // If row 0 is also open, it is reset to 1* so the two open rows split the height
            // evenly.
            if (double.IsInfinity(secondRow.MaxHeight))
                secondRow.Height = new GridLength(1.0, GridUnitType.Star);
        }

        /// <summary>モニタ部のExpanderCollapsedイベント</summary>
        /// <param name="sender">イベント発生源</param>
        /// <param name="e">イベントデータ</param>
        private void MonitorExpander_Collapsed(object sender, RoutedEventArgs e)
        {
            // Row 2 is pinned to 44 without checking the expander's state.
            this.ParentAreaToMinimum(this.rightGrid.RowDefinitions[2]);
        }

        /// <summary>親要素のRow設定（拡張エリア）</summary>
        /// <param name="targetRow">対象Row</param>
        private void ParentAreaToFree(RowDefinition targetRow)
        {
            // A minimum of 128 keeps an open section from being squeezed below that height by the
            // other star row.
            targetRow.MinHeight = 128.0;
            // Removing the limit is what the Expanded handlers later check to tell that a row is
            // open.
            targetRow.MaxHeight = double.PositiveInfinity;
            targetRow.Height = new GridLength(1.0, GridUnitType.Star);
        }

        /// <summary>親要素のRow設定（縮小）</summary>
        /// <param name="targetRow">対象Row</param>
        private void ParentAreaToMinimum(RowDefinition targetRow)
        {
            // Setting MinHeight, MaxHeight and Height all to 44 fixes the row at exactly 44
            // pixels, leaving room for only the collapsed Expander's header.
            targetRow.MinHeight = 44.0;
            targetRow.MaxHeight = 44.0;
            targetRow.Height = new GridLength(44.0);
        }
    }
}
