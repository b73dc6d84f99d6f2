/*
 * A WPF menu bar control with three parts. A main toggle button opens a context menu bound to
 * MenuItems. A custom toggle button opens a menu that wraps each CustomItems entry as a
 * CustomMenuItem, marked selected when SpeedButtonItems holds an item with the same header string.
 * SwitchSelectedCommand adds or removes the matching item in SpeedButtonItems, and that change
 * rebuilds the custom menu. Speed items can be reordered by dragging: mouse down captures the
 * mouse and shows a DragAdorner ghost, mouse move slides the ghost along the strip and swaps the
 * item with a neighbour, and mouse up removes the ghost. The static collection handlers act on the
 * most recently constructed instance, not on the owner of the collection that raised the event.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Animation;
using SolveRex.CustomControls;
using SolveRex.View.Adorners;
using SolveRex.ViewModel;

namespace SolveRex.UserControls
{
    /// <summary>
    /// Interaction logic for SpeedMenuBar.xaml
    /// </summary>
    public partial class SpeedMenuBar
    {
        /// <summary>
        /// アプリケーション固有に使われている<see cref="SpeedMenuBar"/>．
        /// </summary>
        private static SpeedMenuBar thisMenuBar;

        /// <summary>
        /// 依存関係プロパティ
        /// </summary>
        public static readonly DependencyProperty MenuItemsProperty =
            DependencyProperty.Register("MenuItems", typeof(ObservableCollection<MenuItem>),
                typeof(SpeedMenuBar), new PropertyMetadata(null, OnMenuItemsChanged));

        /// <summary>
        /// 依存関係プロパティ
        /// </summary>
        public static readonly DependencyProperty CustomItemsProperty =
            DependencyProperty.Register("CustomItems", typeof(ObservableCollection<MenuItem>),
                typeof(SpeedMenuBar), new PropertyMetadata(null, OnCustomItemsChange));

        /// <summary>
        /// 依存関係プロパティ
        /// </summary>
        public static readonly DependencyProperty SpeedButtonItemsProperty =
            DependencyProperty.Register("SpeedButtonItems", typeof(ObservableCollection<MenuItem>),
                typeof(SpeedMenuBar), new PropertyMetadata(null, OnSpeedButonItemsChange));

        /// <summary>
        /// 依存関係プロパティ
        /// </summary>
        private static readonly DependencyProperty CustomMenuItemsItemsProperty =
            DependencyProperty.Register("CustomMenuItems", typeof(ObservableCollection<CustomMenuItem>),
                typeof(SpeedMenuBar));

        /// <summary>
        /// 使用されるアイテム
        /// </summary>
        public ObservableCollection<MenuItem> MenuItems
        {
            get { return (ObservableCollection<MenuItem>) GetValue(MenuItemsProperty); }
            set { SetValue(MenuItemsProperty, value); }
        }

        /// <summary>
        /// 表示可能な全アイテム
        /// </summary>
        public ObservableCollection<MenuItem> CustomItems
        {
            get { return (ObservableCollection<MenuItem>) GetValue(CustomItemsProperty); }
            set { SetValue(CustomItemsProperty, value); }
        }

        /// <summary>
        /// クイックボタンのアイテム
        /// </summary>
        public ObservableCollection<MenuItem> SpeedButtonItems
        {
            get { return (ObservableCollection<MenuItem>) GetValue(SpeedButtonItemsProperty); }
            set
            {
                SetValue(SpeedButtonItemsProperty, value);
                // Handlers are attached to the items in the collection at the moment of this
                // assignment; the constructor assigns an empty collection, so nothing is attached
                // there.
                foreach (var item in SpeedButtonItems)
                {
                    // Passing true registers for handled events too, so drag tracking still runs
                    // after the MenuItem itself has handled the press or release.
                    item.AddHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown), true);
                    item.AddHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp), true);
                }
            }
        }

        /// <summary>
        /// ユーザーが入力可能なアイテム
        /// </summary>
        public ObservableCollection<CustomMenuItem> CustomMenuItems
        {
            get { return (ObservableCollection<CustomMenuItem>) GetValue(CustomMenuItemsItemsProperty); }
            // The setter is private, so only SetCustomMenu replaces this collection.
            private set { SetValue(CustomMenuItemsItemsProperty, value); }
        }

        /// <summary>
        /// 選択状態を切り替えるコマンド
        /// </summary>
        private DelegateCommand SwitchSelectedCommand { get; set; }

        /// <summary>
        /// ドラッグしているゴースト
        /// </summary>
        private DragAdorner dragGhost = null;

        /// <summary>
        /// Window-relative X of the last mouse position during a drag. It is updated on every move,
        /// so each move yields only the delta since the previous one. It is set to NaN on release.
        /// </summary>
        private double dragStartPointX;

        /// <summary>
        /// Set only when the ghost actually shifted, so the release handler can tell a drag from a
        /// plain click.
        /// </summary>
        private bool isSpeedMenuItemMoved;

        /// <summary>
        /// デフォルト
        /// </summary>
        public SpeedMenuBar()
        {
            // This must run first, because the property-changed callbacks triggered below reach
            // MenuButton, CustomButton and their context menus, which are created here.
            InitializeComponent();
            // Created before the collections are assigned, so each CustomMenuItem built by
            // SetCustomMenu receives a non-null command.
            SwitchSelectedCommand = new DelegateCommand(ExecuteSwitchSelectedCommand);
            // The static CollectionChanged handlers refresh whichever instance this field points
            // to, which is the last one constructed.
            thisMenuBar = this;
            MenuItems = new ObservableCollection<MenuItem>();
            // SpeedButtonItems is still null at this point, so SetCustomMenu takes its unselected
            // branch over an empty list. The next line rebuilds it with both collections set.
            CustomItems = new ObservableCollection<MenuItem>();
            SpeedButtonItems = new ObservableCollection<MenuItem>();
            
        }

        /// <summary>
        /// メニューのアイテム変更時
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnMenuItemsChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var s = d as SpeedMenuBar; 
            if (s == null) return;

            if (s.MenuItems != null)
            {
                s.MenuItems.CollectionChanged -= MenuItemsCollectionChanged; //多重登録防止
                s.MenuItems.CollectionChanged += MenuItemsCollectionChanged;
                // The main button's context menu displays the MenuItems collection itself, with no
                // wrapping.
                s.MenuButton.ContextMenu.ItemsSource = s.MenuItems;
            }
        }

        /// <summary>
        /// コレクションが変わったら再度割り当てる
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void MenuItemsCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            if (thisMenuBar != null)
            {
                // The same collection is reassigned to the menu on each add, remove or move in it.
                thisMenuBar.MenuButton.ContextMenu.ItemsSource = thisMenuBar.MenuItems;
            }
        }

        /// <summary>
        /// カスタムメニューアイテム変更
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnCustomItemsChange(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var s = d as SpeedMenuBar;
            if (s == null) return;

            if (s.CustomItems != null)
            {
                // CustomItems and SpeedButtonItems share one handler, because a change to either
                // one alters which custom entries show as selected.
                s.CustomItems.CollectionChanged -= CustomMenuItemsCollectionChanged;
                s.CustomItems.CollectionChanged += CustomMenuItemsCollectionChanged;
                s.SetCustomMenu();
                
            }
        }

        /// <summary>
        /// スピードボタンメニュー変更
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void OnSpeedButonItemsChange(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var s = d as SpeedMenuBar;
            if (s == null) return;

            if (s.SpeedButtonItems != null)
            {
                // Any add or remove in the strip rebuilds the custom menu, so its selection flags
                // keep matching the strip's contents.
                s.SpeedButtonItems.CollectionChanged -= CustomMenuItemsCollectionChanged;
                s.SpeedButtonItems.CollectionChanged += CustomMenuItemsCollectionChanged;
                s.SetCustomMenu();
            }
        }

        /// <summary>
        /// カスタムメニューのアイテム変更
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private static void CustomMenuItemsCollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            if (thisMenuBar != null)
            {
                thisMenuBar.SetCustomMenu();
            }
        }

        /// <summary>
        /// ボタンを押して開いた，ごく一部のコンテキストメニューが閉じた，左クリック時，ボタンを「押されていない」状態にする
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MenuButtonContextMenuClosed(object sender, RoutedEventArgs e)
        {
            // Resetting IsChecked lets the next press take the opening branch of OpenContextMenu
            // again.
            MenuButton.IsChecked = false;
        }

        /// <summary>
        /// ボタンを押して開いた，ごく一部のコンテキストメニューが閉じた，左クリック時，ボタンを「押されていない」状態にする
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void CustomButtonContextMenuClosed(object sender, RoutedEventArgs e)
        {
            CustomButton.IsChecked = false;
        }

        /// <summary>
        /// コンテキストメニューを開くイベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OpenContextMenu(object sender, MouseButtonEventArgs e)
        {
            var tb = sender as ToggleButton;
            if (tb != null)
            {
                // For example, the first press finds IsChecked false, opens the menu and checks
                // the button. The second press only closes the menu, and the Closed handler then
                // clears IsChecked. A null IsChecked also takes the closing branch.
                if (tb.IsChecked == false) //開いていない：開く
                {
                    OpenContextMenu(tb);
                    tb.IsChecked = true;
                }
                else //自分自身のメニューが開いている：閉じる
                {
                    tb.ContextMenu.IsOpen = false;
                }
            }

            // The event is marked handled whether or not the sender was a ToggleButton.
            e.Handled = true;
        }

        /// <summary>
        /// コンテキストメニューを開かないイベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UnOpenContextMenu(object sender, MouseButtonEventArgs e)
        {
            // Swallows the press without any other action.
            e.Handled = true;
        }

        /// <summary>
        /// 常にコンテキストメニューを開かないようにスキップする
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SkipChecked(object sender, MouseButtonEventArgs e)
        {
            e.Handled = true;
        }

        /// <summary>
        /// コンテキストメニューを開いて位置を調整
        /// </summary>
        /// <param name="button"></param>
        private void OpenContextMenu(ToggleButton button)
        {
            button.ContextMenu.HorizontalOffset = 0;
            button.ContextMenu.VerticalOffset = 0;
            // Offsets are zeroed and the menu is opened before measuring, so TranslatePoint
            // reports the menu's default placement.
            button.ContextMenu.IsOpen = true;

            var p = button.TranslatePoint(new Point(), ButtonPanel);
            var bp = button.ContextMenu.TranslatePoint(new Point(), ButtonPanel);

            // Example: the button sits at (40,0) in ButtonPanel, the opened menu at (30,25), and
            // the button's height is 24. The horizontal offset becomes 10 and the vertical offset
            // becomes 24-25 = -1. This moves the menu's top-left corner to (40,24), right under
            // the button's left edge.
            button.ContextMenu.HorizontalOffset = p.X - bp.X;
            button.ContextMenu.VerticalOffset = button.ActualHeight - (bp.Y - p.Y);
        }

        /// <summary>
        /// カスタムメニューは自分に依存したメニューに設定する
        /// </summary>
        private void SetCustomMenu()
        {
            // With no CustomItems, the current CustomMenuItems and menu source are left unchanged.
            if (CustomItems == null) return;

            // A new collection of wrappers is built on each call, replacing every earlier
            // CustomMenuItem.
            CustomMenuItems = new ObservableCollection<CustomMenuItem>();

            if (SpeedButtonItems != null)
            {
                foreach (var item in CustomItems)
                {
                    // Items match when their headers, cast to string, are equal. A header that is
                    // not a string makes the cast throw InvalidCastException.
                    var selected = SpeedButtonItems.Any(i => (string) i.Header == (string) item.Header);
                    CustomMenuItems.Add(new CustomMenuItem(item, selected, SwitchSelectedCommand));
                }
            }
            else
            {
                foreach (var item in CustomItems)
                {
                    CustomMenuItems.Add(new CustomMenuItem(item, false, SwitchSelectedCommand));
                }
            }

            CustomButton.ContextMenu.ItemsSource = CustomMenuItems;
        }

        /// <summary>
        /// 選択状態を切り替える
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteSwitchSelectedCommand(object obj)
        {
            // The command parameter must be a MenuItem. Anything else does nothing.
            var item = obj as MenuItem;
            if (item == null) return;

            var target = CustomMenuItems.FirstOrDefault(i => (string)i.Header == (string)item.Header);

            if (target != null)
            {
                // After the flip, IsSelected tells whether the item should now be in the strip.
                target.IsSelected = !target.IsSelected;
                if (target.IsSelected)//選択されていたら
                {
                    var t = CustomItems.FirstOrDefault(i => (string)i.Header == (string)target.Header);
                    // The original CustomItems entry is added, not the wrapper. The Add raises
                    // CollectionChanged, which rebuilds CustomMenuItems, so target is replaced by
                    // a new wrapper whose flag comes from the strip.
                    SpeedButtonItems.Add(t);
                }
                else//選択されていなかったら
                {
                    var t = SpeedButtonItems.FirstOrDefault(i => (string)i.Header == (string)target.Header);
                    // If no header matches, Remove receives null, returns false, and the strip is
                    // unchanged.
                    SpeedButtonItems.Remove(t);
                }

                SpeedButtonMenu.ItemsSource = SpeedButtonItems;

            }
        }

        /// <summary>
        /// Moves the drag ghost horizontally within SpeedButtonMenu and reorders SpeedButtonItems
        /// when the ghost overlaps a neighbour far enough. It runs only while the left button is
        /// down and a ghost exists.
        /// </summary>
        private void SpeedMenuItem_MouseMove(object sender, MouseEventArgs e)
        {
            // Get Position
            if (e.LeftButton == MouseButtonState.Pressed && dragGhost != null)
            {
                var window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);

                var windowPt = e.GetPosition(window);
                var pt = new Point();
                pt = dragGhost.Position;
                // Example: the previous X was 100 and the mouse is now at 107, so difX is 7 and
                // the stored X becomes 107.
                double difX = windowPt.X - dragStartPointX;
                dragStartPointX = windowPt.X;

                // Set FlowDirection
                FlowDirection flowDirection;

                // The ghost's left edge, measured in the strip's coordinates.
                double tmpX = dragGhost.TranslatePoint(new Point(), SpeedButtonMenu).X;

                if (difX > 0)
                {
                    flowDirection = FlowDirection.LeftToRight;
                    if (tmpX + dragGhost.ActualWidth >= SpeedButtonMenu.ActualWidth)
                    {
                        // Keeps the ghost inside the right edge. With a strip width of 300, a
                        // ghost left of 245 and a ghost width of 60, the right side is 305, so
                        // difX becomes -5 and the ghost's right edge rests at 300.
                        difX = SpeedButtonMenu.ActualWidth - (tmpX + dragGhost.ActualWidth);
                    }
                }
                else
                {
                    flowDirection = FlowDirection.RightToLeft;
                    if (tmpX < Math.Abs(difX))
                    {
                        // Keeps the ghost inside the left edge. With tmpX at 4 and difX at -10,
                        // difX becomes -4 and the ghost lands at 0.
                        difX = -tmpX;
                    }
                }

                // Move Point
                if (difX != 0)
                {
                    // Only real movement marks the drag as moved.
                    pt.X += difX;
                    isSpeedMenuItemMoved = true;
                }
                else
                {
                    // No horizontal movement means no reordering check.
                    return;
                }

                // Get Index
                dragGhost.Position = pt;

                // Mouse capture from the press keeps the dragged MenuItem as the sender even when
                // the pointer leaves it.
                var item = sender as MenuItem;
                if (item != null)
                {
                    // Translate from Sorting Position
                    var index = SpeedButtonItems.IndexOf(item);
                    MenuItem fromTarget = null;
                    var fromX = Double.NaN;

                    // Decide Next Target.
                    var nowX = dragGhost.TranslatePoint(new Point(), this).X;
                    // nowX is the ghost's left edge in this control's coordinates, and the
                    // direction of the latest move picks which neighbour to test.
                    switch (flowDirection)
                    {
                        case FlowDirection.RightToLeft:
                            // The first item has no left neighbour to swap with.
                            if (index <= 0) break;
                            fromTarget = SpeedButtonItems[index - 1];
                            fromX = fromTarget.TranslatePoint(new Point(), this).X;
                            // Example: the left neighbour is at 100 and the dragged item is 40
                            // wide, so the swap happens once the ghost's left edge reaches 120 or
                            // less.
                            if (fromX + item.ActualWidth/2 >= nowX) // 左側に半分ほどはみ出たとき実行。
                            {
                                //Slide (Next to Original Position)
                                var storyBoard = ((Storyboard) FindResource(flowDirection.ToString())).Clone();
                                // A clone of the resource named after the direction is targeted at
                                // the neighbour, so the shared resource itself is not retargeted.
                                Storyboard.SetTarget(storyBoard, fromTarget);
                                storyBoard.Begin();

                                // Swaping ItemsSource
                                SpeedButtonItems.Move(index, index - 1);
                            }
                            break;
                        case FlowDirection.LeftToRight:
                            // The last item has no right neighbour.
                            if (index >= (SpeedButtonItems.Count - 1)) break;
                            fromTarget = SpeedButtonItems[index + 1];
                            fromX = fromTarget.TranslatePoint(new Point(), this).X;
                            // Example: the right neighbour is at 200, the item is 40 wide and the
                            // ghost is 60 wide. The swap happens once the ghost's left edge
                            // reaches 160, since 220 <= 220.
                            if (fromX + item.ActualWidth / 2 <= nowX+dragGhost.ActualWidth) // 右側に半分ほどはみ出たとき実行。
                            {
                                //Slide (Next to Original Position)
                                var storyBoard = ((Storyboard)FindResource(flowDirection.ToString())).Clone();
                                Storyboard.SetTarget(storyBoard, fromTarget);
                                storyBoard.Begin();

                                // Swaping ItemsSource
                                SpeedButtonItems.Move(index, index + 1);
                            }
                            break;
                    }
                }
            }
        }

        private void SpeedMenuItem_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            var uiElement = sender as UIElement;
            // Capturing the mouse sends later moves and the release to this item even outside its
            // bounds.
            uiElement.CaptureMouse();
            var window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
            dragStartPointX = e.GetPosition(window).X;

            // Clone Drag Ghost
            var item = sender as MenuItem;
            // Only one ghost exists at a time. A press while a ghost is present only resets the
            // start X.
            if (dragGhost == null && item != null)
            {
                var layer = AdornerLayer.GetAdornerLayer(this);
                SpeedButtonMenu.AllowDrop = true;
                dragGhost = new DragAdorner(item, 1, 1, false);

                // Set Position
                var pt = new Point();
                // The ghost is placed at the item's X plus 16 and at half of this control's
                // Height.
                pt.X = item.TranslatePoint(new Point(), this).X + 16;
                pt.Y = Height/2;
                dragGhost.Position = pt;

                // Set Adorner Control
                layer.Add(dragGhost);
                // The real item is hidden while its ghost is dragged; the release handler makes it
                // visible again.
                item.Opacity = 0;
                
            }
        }

        private void SpeedMenuItem_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            // NaN marks that no drag is in progress until the next press sets a start X.
            dragStartPointX = double.NaN;

            var item = sender as MenuItem;
            if (dragGhost != null && item != null)
            {
                var layer = AdornerLayer.GetAdornerLayer(this);
                item.Opacity = 1;
                // The ghost is removed from the same adorner layer it was added to, and the field
                // is cleared so the next press can create a new one.
                layer.Remove(dragGhost);
                dragGhost = null;
            }

            var target = sender as UIElement;
            target.ReleaseMouseCapture();
            
            if (isSpeedMenuItemMoved)
            {
                // A release after real movement is marked handled so the drag does not also count
                // as a click. A press without movement leaves the release unhandled. The flag is
                // reset for the next drag.
                e.Handled = true;
                isSpeedMenuItemMoved = false;
            }



        }
    }
}
