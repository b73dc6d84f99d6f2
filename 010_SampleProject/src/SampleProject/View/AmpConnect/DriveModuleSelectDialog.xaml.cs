/*
 * Keeps the horizontal scroll position of two data grids in step, each paired with a separate
 * scroll viewer that stands in when the grid has no data rows. On load, the page stops the hosting
 * window from being resized. For each grid it then digs the ScrollViewer out of the grid's
 * template, hooks ScrollChanged on both viewers and records the pair in a dictionary keyed by the
 * grid's viewer. A horizontal change on either side copies that side's offset to the other, and
 * vertical-only changes are ignored.
 */
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using SolveRex.CustomControls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AmpConnect
{
    /// <summary>
    /// DriveModuleSelectDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class DriveModuleSelectDialog : Page
    {
        // スクロールイベント用の辞書
        private Dictionary<ScrollViewer, ScrollViewer> listViewCombi = new Dictionary<ScrollViewer, ScrollViewer>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DriveModuleSelectDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 初期表示後処理
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // サイズ調整禁止
            Window parent = TreeHelper.FindVisualParent<Window>(this);
            parent.ResizeMode = ResizeMode.NoResize;

            // スクロールイベントの登録
            this.RegistScrollEvent(this.gridProductInfoLeft, this.noDataScrollbarLeft);
            // Each grid may be registered only once, because Dictionary.Add throws on a duplicate
            // key.
            this.RegistScrollEvent(this.gridProductInfoRight, this.noDataScrollbarRight);
        }

        /// <summary>
        /// データグリッド スクロールイベント(横スクロール用)
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void DataGrid_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            ScrollViewer scrollViewer = sender as ScrollViewer;

            // Example: the grid moves to offset 120, and the companion is scrolled to 120. The
            // companion's own event then scrolls the grid to 120 again, which is no change, so the
            // exchange stops there.
            if (e.HorizontalChange != 0)
            {
                this.ScrollChangedForDataGrid(scrollViewer);
            }
        }

        /// <summary>
        /// データ行がない時の対応 スクロールイベント(横スクロール用)
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void Scrollbar_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            ScrollViewer scrollViewer = sender as ScrollViewer;

            if (e.HorizontalChange != 0)
            {
                // The same zero-change check ends the echo when the scroll starts from the
                // companion side.
                this.ScrollChangedForScrollViewer(scrollViewer);
            }
        }

        /// <summary>
        /// Popup マウスダウンイベント(Popup部分の下にある要素にイベントを伝達させない)
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">e</param>
        private void CustomPopup_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Marking the event handled stops the routed mouse-down from reaching elements beneath
            // the popup.
            e.Handled = true;
        }

        /// <summary>
        /// スクロールイベント登録処理
        /// </summary>
        /// <param name="dataGrid">データグリッドのコントロール</param>
        /// <param name="noDataScrollViewer">データが存在しないときのスクロールビューのコントロール</param>
        private void RegistScrollEvent(CustomDataGrid dataGrid, ScrollViewer noDataScrollViewer)
        {
            // This expects the grid template's first visual child to be a Decorator whose Child is
            // the ScrollViewer. That tree exists only once the template is applied, which is why
            // registration runs from Page_Loaded.
            Decorator border = VisualTreeHelper.GetChild(dataGrid, 0) as Decorator;
            if (border == null)
            {
                // If the expected tree is not there, the grid is left unsynchronised and no pair
                // is recorded.
                return;
            }

            ScrollViewer scrollViewer = border.Child as ScrollViewer;
            if (scrollViewer == null)
            {
                return;
            }

            // データグリッドのスクロールイベントに通知メソッドを登録
            scrollViewer.ScrollChanged += new ScrollChangedEventHandler(this.DataGrid_ScrollChanged);

            // データグリッドのスクロールビューとデータなし時のスクロールビューをキーに関連付けをする
            this.listViewCombi.Add(scrollViewer, noDataScrollViewer);

            // データが存在しないときのスクロールビューのスクロールイベントに通知メソッドを登録
            this.listViewCombi[scrollViewer].ScrollChanged += new ScrollChangedEventHandler(this.Scrollbar_ScrollChanged);
        }
        /// <summary>
        /// スクロールイベント処理(横スクロール用)
        /// </summary>
        /// <param name="scrollViewer">データグリッドのスクロールビューのコントロール</param>
        private void ScrollChangedForDataGrid(ScrollViewer scrollViewer)
        {
            // Viewers that were never registered are ignored, such as a grid whose template lookup
            // failed.
            if (scrollViewer == null || !this.listViewCombi.ContainsKey(scrollViewer))
            {
                return;
            }

            // データグリッドのスクロールビューをスクロールした時、データが存在しないときのスクロールビューの横方向のスクロール値と通知メソッドを通知
            this.listViewCombi[scrollViewer].ScrollToHorizontalOffset(scrollViewer.HorizontalOffset);
        }

        /// <summary>
        /// データが存在しないときのスクロールビューのスクロールイベント処理(横スクロール用)
        /// </summary>
        /// <param name="noDataScrollViewer">データが存在しないときのスクロールビューのコントロール</param>
        private void ScrollChangedForScrollViewer(ScrollViewer noDataScrollViewer)
        {
            // The companion-to-grid direction needs a reverse lookup by value. This is a linear
            // scan that takes the first grid viewer paired with the given companion, so with two
            // pairs it makes at most two comparisons.
            ScrollViewer targetScrollViewer = null;

            foreach (ScrollViewer scrollViewer in this.listViewCombi.Keys)
            {
                // 関連付けされたスクロールビューを探索
                if (this.listViewCombi[scrollViewer] == noDataScrollViewer)
                {
                    targetScrollViewer = scrollViewer;
                    break;
                }
            }

            // No match means the sender is not a registered companion, so nothing is scrolled.
            if (targetScrollViewer == null)
            {
                return;
            }

            // データなし時のスクロールビューをスクロールした時、関連付けされたデータグリッドのスクロールビューの横方向のスクロール値と通知メソッドを通知
            targetScrollViewer.ScrollToHorizontalOffset(this.listViewCombi[targetScrollViewer].HorizontalOffset);
        }
    }
}
