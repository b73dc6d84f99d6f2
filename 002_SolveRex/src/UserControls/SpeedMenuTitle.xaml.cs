/*
 * Builds a custom window title bar with several parts: a menu button listing MenuItems, a strip of
 * quick-access buttons copied from those items, an overflow popup for buttons that do not fit, the
 * title text and the minimize/maximize/restore/close buttons. Each rebuild copies the MenuItem
 * entries of MenuItems into new items and wraps them in CustomMenuItems for the customize menu.
 * SpeedButtonState then chooses and orders the quick buttons: it holds indices into
 * CustomMenuItems in display order, strip first and then overflow. Every rebuild ends in
 * ReSetSpeedMenuTitleElementSize, which MeasureOverride also runs and which moves buttons between
 * strip and overflow to fit the width. Copies are tied to their source only through their string
 * Header. A message hook and a custom system menu take over the caption right-click and Alt+Space.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Interop;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Imaging;
using SolriroCommon.Utilities.Helpers;
using SolveRex.CustomControls;
using SolveRex.View.Adorners;
using SolveRex.ViewModel;

namespace SolveRex.UserControls
{
  /// <summary>
  /// SpeedMenuTitle.xaml 的互動邏輯
  /// </summary>
  public partial class SpeedMenuTitle
  {
    #region enum

    /// <summary>
    /// Bit flags for the three caption buttons; SetCaptionButtonVisibility tests each bit of
    /// CaptionButtonVisibility against them.
    /// </summary>
    private enum ButtonType
    {
      Close = 1,
      Maximum = 2,
      Minimum = 4
    }

    /// <summary>
    /// Public choice of caption buttons built from ButtonType bits: CloseButtonOnly is the Close
    /// bit alone (1), AllButton sets all three bits (7).
    /// </summary>
    public enum ButtonVisibility
    {
      CloseButtonOnly = 1,
      AllButton = (int)(ButtonType.Close | ButtonType.Maximum | ButtonType.Minimum)
    }

    #endregion

    #region constructor

    public SpeedMenuTitle()
    {
      InitializeComponent();
      SwitchSelectedCommand = new DelegateCommand(ExecuteSwitchSelectedCommand);
      // The static collection-change handlers reach the control through this field, so they act on
      // the instance constructed last, whichever collection raised the event.
      thisSpeedMenuTitle = this;
      // SpeedButtonState is assigned before MenuItems because its change callback only rebuilds
      // when MenuItems is non-null, so here it just subscribes; assigning MenuItems next runs the
      // first SetCustomMenu.
      SpeedButtonState = new ObservableCollection<int>();
      MenuItems = new ObservableCollection<Control>();

      fullScreenThickness = new Thickness(8);
      // In the designer there is no host window, so the deferred border capture below is skipped.
      if (DesignerProperties.GetIsInDesignMode(this)) return;
      // Window.GetWindow finds no window while the control is still being built, so the owner's
      // original border thickness is read later at Loaded priority; until then ownerThickness
      // stays null and SetWindowBorderThickness does nothing.
      Dispatcher.BeginInvoke(new Action(() => { ownerThickness = Window.GetWindow(this).BorderThickness; }),
                             System.Windows.Threading.DispatcherPriority.Loaded);
    }

    #endregion

    #region PublicMethod

    /// <summary>
    /// Source list for the menu button and the quick buttons. Only MenuItem entries become quick
    /// buttons, and GetCustomMenuItems skips any other control. Replacing the list or changing it
    /// rebuilds everything through SetCustomMenu.
    /// </summary>
    public ObservableCollection<Control> MenuItems
    {
      get
      {
        return (ObservableCollection<Control>)GetValue(MenuItemsProperty);
      }
      set
      {
        SetValue(MenuItemsProperty, value);
      }
    }

    /// <summary>
    /// Customize-menu entries, one per MenuItem in MenuItems and in the same order, replaced by a
    /// new collection on each rebuild; IsSelected marks the entries shown as quick buttons.
    /// </summary>
    public ObservableCollection<CustomMenuItem> CustomMenuItems
    {
      get
      {
        return (ObservableCollection<CustomMenuItem>)GetValue(CustomMenuItemsItemsProperty);
      }
      private set
      {
        SetValue(CustomMenuItemsItemsProperty, value);
      }
    }

    public string Title
    {
      get
      {
        return (string)GetValue(TitleProperty);
      }
      set
      {
        SetValue(TitleProperty, value);
      }
    }

    /// <summary>
    /// ReSetSpeedMenuTitleElementSize reads this on every measure, but the caption buttons
    /// themselves are updated only in Loaded and on window state changes, since the registration
    /// below has no change callback.
    /// </summary>
    public ButtonVisibility CaptionButtonVisibility
    {
      get
      {
        return (ButtonVisibility)GetValue(CaptionButtonVisibilityProperty);
      }
      set
      {
        SetValue(CaptionButtonVisibilityProperty, value);
      }
    }

    /// <summary>
    /// Indices into CustomMenuItems in display order, strip items first and then overflow items;
    /// e.g. headers [A,B,C,D] with D and B on the strip give [3,1]. Assigning a new collection runs
    /// ResetSpeedButtonState, and so does any change to it unless the left button is down.
    /// </summary>
    public ObservableCollection<int> SpeedButtonState
    {
      get
      {
        return (ObservableCollection<int>)GetValue(SpeedButtonStateProperty);
      }
      set
      {
        SetValue(SpeedButtonStateProperty, value);
      }
    }

    public BitmapImage TitleBarIcon
    {
      get
      {
        return (BitmapImage)GetValue(TitleBarIconProperty);
      }
      set
      {
        SetValue(TitleBarIconProperty, value);
      }
    }

    public bool QuickAccessToolBarEnabled
    {
      get
      {
        return (bool) GetValue(QuickAccessToolBarEnabledProperty);
      }
      set
      {
        SetValue(QuickAccessToolBarEnabledProperty,value);
      }
    }

    public static readonly DependencyProperty TitleBarIconProperty = DependencyProperty.Register(
      "TitleBarIcon", typeof(BitmapImage), typeof(SpeedMenuTitle), new PropertyMetadata(null));

    public static readonly DependencyProperty MenuItemsProperty = DependencyProperty.Register(
      "MenuItems", typeof(ObservableCollection<Control>), typeof(SpeedMenuTitle),
      new PropertyMetadata(null, OnMenuItemsChanged));

    public static readonly DependencyProperty  TitleProperty = DependencyProperty.Register(
      "Title", typeof(string), typeof(SpeedMenuTitle),
      new PropertyMetadata(string.Empty));

    public static readonly DependencyProperty  CaptionButtonVisibilityProperty = DependencyProperty.Register(
      "CaptionButtonVisibility", typeof(ButtonVisibility), typeof(SpeedMenuTitle),
      new PropertyMetadata(ButtonVisibility.AllButton));

    public static readonly DependencyProperty SpeedButtonStateProperty = DependencyProperty.Register(
      "SpeedButtonState", typeof(ObservableCollection<int>), typeof (SpeedMenuTitle),
      new PropertyMetadata(null, OnSpeedButtonStateChanged));

    public static readonly DependencyProperty QuickAccessToolBarEnabledProperty = DependencyProperty.Register(
      "QuickAccessToolBarEnabled", typeof (bool), typeof (SpeedMenuTitle), new PropertyMetadata(true));

    /// <summary>
    /// Registered under the name CustomMenuItems but kept private, so only this class can assign
    /// it.
    /// </summary>
    private static readonly DependencyProperty CustomMenuItemsItemsProperty = DependencyProperty.Register(
      "CustomMenuItems", typeof(ObservableCollection<CustomMenuItem>), typeof(SpeedMenuTitle),
      new PropertyMetadata(null));
    #endregion
    #region private property

    /// <summary>
    /// Handed to each CustomMenuItem; runs ExecuteSwitchSelectedCommand with the clicked MenuItem
    /// to add or remove a quick button.
    /// </summary>
    private DelegateCommand SwitchSelectedCommand { get; set; }

    #endregion
    #region private field
    /// <summary>
    /// Win32 WM_SYSCOMMAND codes. The custom system menu sends them to the host window, and WndProc
    /// matches SC_KEYMENU to catch Alt+Space.
    /// </summary>
    private const int SC_SIZE = 0xF000;
    private const int SC_MOVE = 0xF010;
    private const int SC_MINIMIZE = 0xF020;
    private const int SC_MAXIMIZE = 0xF030;
    private const int SC_CLOSE = 0xF060;
    private const int SC_KEYMENU = 0xF100;
    private const int SC_RESTORE = 0xF120;

    private static SpeedMenuTitle thisSpeedMenuTitle;
    /// <summary>
    /// Border thickness forced on the host window while it is maximized: 8 on every side.
    /// </summary>
    private readonly Thickness fullScreenThickness;

    /// <summary>
    /// Pointer X in the active window at the previous drag event, so each MouseMove yields only its
    /// own step; set to NaN on button-up.
    /// </summary>
    private double dragStartPointX;
    /// <summary>
    /// Left edge of the dragged button within SpeedButtonMenu, kept between 0 and the strip width
    /// minus the ghost width.
    /// </summary>
    private double dragDistance;
    /// <summary>
    /// Set by any mouse move during a drag, even a zero step; it makes the next button-up swallow
    /// the click so a reorder does not also run the button.
    /// </summary>
    private bool  isSpeedMenuItemMoved;

    /// <summary>
    /// Host window's border thickness as first seen; null until the deferred read in the
    /// constructor has run.
    /// </summary>
    private Thickness? ownerThickness;

    /// <summary>
    /// Layout widths in device-independent pixels. Menu button 27 plus customize button 16 give the
    /// fixed 43, the title keeps at least 60 when quick buttons exist, and each quick button takes
    /// 26.
    /// </summary>
    private readonly double menuButtonWidth = 27;
    private readonly double customButtonWidth = 16;
    private readonly double titleTextBlockMinWidth = 60;
    private double speedButtonWidth = 26;

    /// <summary>
    /// Adorner drawn in place of the dragged button; non-null only between button-down and
    /// button-up on a quick button.
    /// </summary>
    private DragAdorner dragGhost = null;
    /// <summary>
    /// Quick button whose sub-item menu is open, remembered so SpeedButtonContextMenuClosed can
    /// uncheck it.
    /// </summary>
    private MenuItem onSpeedButtonControl;
    #endregion


    #region protetcted method

    /// <summary>
    /// Lays out the title parts for the offered size, then asks for at least the caption panel
    /// width that ReSetSpeedMenuTitleElementSize has just set; e.g. 40 offered with all caption
    /// buttons (108) returns 108. The height is the control's own Height, not a measured one.
    /// </summary>
    protected override Size MeasureOverride(Size availableSize)
    {
      ReSetSpeedMenuTitleElementSize(availableSize);

      return new Size
               {
                 Width = availableSize.Width < WindowButonPanel.Width ? WindowButonPanel.Width : availableSize.Width,
                 Height = this.Height
               };
    }

    #endregion
    #region Event Handler
    private static void OnMenuItemsChanged(DependencyObject d,DependencyPropertyChangedEventArgs e)
    {
      var speedMenu = d as SpeedMenuTitle;
      if (speedMenu != null && speedMenu.MenuItems != null)
      {
        // Removing before adding keeps a collection from getting the handler twice when the same
        // collection is assigned again.
        speedMenu.MenuItems.CollectionChanged -= MenuItemsCollectionChanged;
        speedMenu.MenuItems.CollectionChanged += MenuItemsCollectionChanged;
        speedMenu.SetCustomMenu();
      }
    }

    private static void MenuItemsCollectionChanged(object sender,NotifyCollectionChangedEventArgs e)
    {
      if (thisSpeedMenuTitle != null)
      {

        // Points the menu button's drop-down at the current MenuItems again before the quick
        // buttons are rebuilt from it.
        thisSpeedMenuTitle.MenuButton.ContextMenu.ItemsSource = thisSpeedMenuTitle.MenuItems;
        thisSpeedMenuTitle.SetCustomMenu();
      }
    }
    private static void OnSpeedButtonStateChanged(DependencyObject d,DependencyPropertyChangedEventArgs e)
    {
      var speedMenu = d as SpeedMenuTitle;
      if (speedMenu != null)
      {
        // Same remove-then-add guard as for MenuItems.
        speedMenu.SpeedButtonState.CollectionChanged -= SpeedButtonState_CollectionChanged;
        speedMenu.SpeedButtonState.CollectionChanged += SpeedButtonState_CollectionChanged;
      }
      // A rebuild needs MenuItems; during construction MenuItems is still null, so this call only
      // subscribes.
      if (speedMenu != null && speedMenu.MenuItems != null && speedMenu.SpeedButtonState != null)
      {
        speedMenu.ResetSpeedButtonState();
      }
    }
    private static void SpeedButtonState_CollectionChanged(object sender,NotifyCollectionChangedEventArgs e)
    {
      // Skipped while the left button is down: SpeedMenuItem_MouseMove moves entries of this
      // collection during a drag, and a rebuild at that moment would replace the buttons being
      // dragged.
      if (thisSpeedMenuTitle != null &&Mouse.LeftButton !=MouseButtonState.Pressed)
      {
        thisSpeedMenuTitle.ResetSpeedButtonState();
      }
    }
    private static void CustomMenuItemsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
    {
      if (thisSpeedMenuTitle != null)
      {
        thisSpeedMenuTitle.SetCustomMenu(); 
      }
    }
    private static void CaptionButtonVisibilityPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
      var speedMenu = d as SpeedMenuTitle;
      if (speedMenu != null)
      {
        speedMenu.SetCaptionButtonVisibility();
      }
    }


    /// <summary>
    /// Each toggle button stays checked while its drop-down is open; closing the menu resets it.
    /// </summary>
    private void MenuButtonContextMenuClosed(object sender, RoutedEventArgs e)
    {
      MenuButton.IsChecked = false;
    }
    private void CustomButtonContextMenuClosed(object sender, RoutedEventArgs e)
    {
      CustomButton.IsChecked = false;
    }
    private void SpeedButtonContextMenuClosed(object sender, RoutedEventArgs e)
    {
      // Only a quick button opened through SpeedMenuItem_MouseLeftButtonUp is recorded here; the
      // field is cleared so a later close does not touch it.
      if (onSpeedButtonControl != null)
      {
        onSpeedButtonControl.IsChecked = false;
        onSpeedButtonControl = null;
      }
    }
    /// <summary>
    /// A quick button with no sub-items is unchecked the moment it is checked, so it acts as a
    /// plain button; one with sub-items stays checked while its menu is open.
    /// </summary>
    private void SpeedButtonCheckedChange(object sender, RoutedEventArgs e)
    {
      var menuItem = sender as MenuItem;
      if (menuItem != null && menuItem.Items.Count <= 0 && menuItem.IsChecked)
      {
        menuItem.IsChecked = false;
      }
    }


    private void HiddenCustomButtonContextMenu_Closed(object sender, RoutedEventArgs e)
    {
      // If the customize menu inside the overflow popup closes with the pointer away from
      // HiddenCustomButton, the overflow toggle is unchecked too; a null hit test means the
      // pointer is outside the button.
      Point mousePosition    = Mouse.GetPosition(HiddenCustomButton);
      HitTestResult hitTestResult = VisualTreeHelper.HitTest(HiddenCustomButton, mousePosition);
      if (hitTestResult == null)
      {
        HiddenButton.IsChecked = false;
      }
      HiddenCustomButton.IsChecked = false;
      // Restores normal dismissal of the overflow popup after OpenContextMenu held it open.
      HiddenButtonPopup.StaysOpen = false;
    }


    /// <summary>
    /// Button-up half of a manual toggle. SkipChecked took capture and handled the button-down, so
    /// the ToggleButton never toggles itself. The menu opens or closes only if the button still
    /// holds capture and the pointer is over it; otherwise the press is dropped. In both cases the
    /// event is marked handled.
    /// </summary>
    private void OpenContextMenu(object sender, MouseButtonEventArgs e)
    {
      var button = sender as ToggleButton;
      Point mousePosition     = Mouse.GetPosition(e.Source as FrameworkElement);
      HitTestResult hitTestResult = VisualTreeHelper.HitTest(button, mousePosition);
      if (button.IsMouseCaptured && hitTestResult != null )
      {
        button.ReleaseMouseCapture();
        if (button != null)
        {
          if (button.IsChecked == false)
          {
            OpenContextMenu(button);
            button.IsChecked = true;
          }
          else
          {
            button.ContextMenu.IsOpen = false;
          }
        }
        e.Handled = true;
      }
      else
      {
        button.ReleaseMouseCapture();
        e.Handled = true;
      }
    }
    private void UnOpenContextMenu(object sender, MouseButtonEventArgs e)
    {
      // Swallows the mouse event so it goes no further.
      e.Handled = true;
    }

    /// <summary>
    /// Takes capture on button-down so the matching button-up reaches OpenContextMenu even if the
    /// pointer leaves; handling the event keeps ToggleButton from changing IsChecked on its own.
    /// </summary>
    private void SkipChecked(object sender, MouseButtonEventArgs e)
    {
      var button = sender as ToggleButton;
      button.CaptureMouse();
      e.Handled = true;
    }
    private void OpenContextMenu(ToggleButton button)
    {
      // Offsets are zeroed before opening, so the position read below is where the menu lands with
      // no offset.
      button.ContextMenu.HorizontalOffset = 0;
      button.ContextMenu.VerticalOffset = 0;
      button.ContextMenu.Visibility = Visibility.Visible;
      // StaysOpen is held true while the menu opens, so opening it does not close
      // HiddenButtonPopup, and is set back to false right after.
      HiddenButtonPopup.StaysOpen = true;
      button.ContextMenu.IsOpen = true;
      HiddenButtonPopup.StaysOpen = false;
      
      // Moves the open menu so its top-left sits at the button's bottom-left. E.g. a 24-high
      // button at (50,0) in ButtonPanel with the menu opened at (40,30) gives HorizontalOffset 50
      // - 40 = 10 and VerticalOffset 24 - 30 = -6.
      Point point = button.TranslatePoint(new Point(), ButtonPanel);
      Point point2 = button.ContextMenu.TranslatePoint(new Point(), ButtonPanel);
      button.ContextMenu.HorizontalOffset = point.X - point2.X ;
      button.ContextMenu.VerticalOffset = button.ActualHeight - (point2.Y - point.Y);
    }
    #endregion

    #region private method


    #region set speedmenu window
    private void SpeedMenuTitle_Loaded(object sender, RoutedEventArgs e)
    {
      // Applies the parts that depend on window state once the control sits in its window, then
      // subscribes to the host's state changes, which repeat the same three steps.
      if (!DesignerProperties.GetIsInDesignMode(this))
      {
        SetCustomSystemMenu();
        SetCaptionButtonVisibility();
        SetWindowBorderThickness();
        Window.GetWindow(this).StateChanged += MainWindow_StateChanged;
      }
      // The message hook goes on the application's main window, whichever window hosts this
      // control, and it is added in design mode as well.
      var handle = new WindowInteropHelper(Application.Current.MainWindow).Handle;
      var source = HwndSource.FromHwnd(handle);
      source.AddHook(WndProc);
    }
    private IntPtr WndProc(IntPtr hwnd, int msg, IntPtr wParam, IntPtr lParam, ref bool handled)
    {
      // Right button-down or button-up on the caption (WM_NCRBUTTONDOWN 0xA4, WM_NCRBUTTONUP 0xA5,
      // hit-test code 2 for HTCAPTION) opens SystemMenuContextMenu; marking it handled keeps the
      // native system menu from showing.
      if (msg == 0xa4 && wParam.ToInt32() == 2 || (msg == 0xa5 && wParam.ToInt32() == 2))
      {
        this.SystemMenuContextMenu.IsOpen = true;
        handled = true;
      }
      // WM_SYSCOMMAND (0x112) with SC_KEYMENU and lParam 32, the space character, is Alt+Space; it
      // opens the menu button's drop-down instead. The hook returns zero in every case.
      if (msg == 0x112 && wParam.ToInt32() == SC_KEYMENU && lParam.ToInt32() == 32)
      { //alt + space
        this.MenuButton.IsChecked = true;
        OpenContextMenu(MenuButton);
        handled = true;
      }
      return IntPtr.Zero;
    }
    void MainWindow_StateChanged(object sender, EventArgs e)
    {
      // Caption buttons, system menu entries and border thickness all depend on WindowState, so
      // every state change refreshes them.
      SetCustomSystemMenu();
      SetCaptionButtonVisibility();
      SetWindowBorderThickness();
    }

    private void MinimumWindowButton_Click(object sender, RoutedEventArgs e)
    {
      // Only WindowState is set here; the StateChanged handler then updates the caption buttons
      // and the border.
      Window.GetWindow(this).WindowState = WindowState.Minimized;
    }

    private void MaximumWindowButton_Click(object sender, RoutedEventArgs e)
    {
      Window.GetWindow(this).WindowState = WindowState.Maximized;
    }

    private void ResizeWindowButton_Click(object sender, RoutedEventArgs e)
    {
      Window.GetWindow(this).WindowState = WindowState.Normal;
    }

    private void CloseWindowButton_Click(object sender, RoutedEventArgs e)
    {
      Window.GetWindow(this).Close();
    }
    #endregion
    #region setspeedbutton window
    private void SpeedMenuItem_MouseMove(object sender, MouseEventArgs e)
    {
      FlowDirection? blockDirection = null;
      // Acts only while a drag started by SpeedMenuItem_MouseLeftButtonDown is in progress, that
      // is, while a ghost exists.
      if (e.LeftButton == MouseButtonState.Pressed && dragGhost != null)
      {
        // Positions are taken in the active window, and because dragStartPointX holds the previous
        // event's X, movedXDistance is this step alone.
        var currentWindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
        Point dragGhostPosition=new Point();
        Point endPoint = e.GetPosition(currentWindow);
        dragGhostPosition = dragGhost.Position;

        double movedXDistance = endPoint.X - dragStartPointX;
        dragStartPointX = endPoint.X;
        dragDistance += movedXDistance;
        double tempDragDistance = dragDistance;
        //設定tempDragDistance
        if (tempDragDistance + dragGhost.ActualWidth > SpeedButtonMenu.ActualWidth)
        {
          // Clamps the left edge to the strip and writes the clamp back so overshoot does not
          // build up; e.g. strip 130, ghost 26 and dragDistance 110 become 104, and anything below
          // 0 becomes 0.
          tempDragDistance = SpeedButtonMenu.ActualWidth - dragGhost.ActualWidth;
          dragDistance = tempDragDistance;
        }
        else if (tempDragDistance < 0)
        {
          tempDragDistance = 0;
          dragDistance = tempDragDistance;
        }
        //設定標記移動方向
        if (movedXDistance > 0)
        {
          blockDirection = FlowDirection.LeftToRight;
          if (tempDragDistance + dragGhost.ActualWidth >= SpeedButtonMenu.ActualWidth)
          {
            // At the right end the step becomes zero: with the edge clamped at 104 in a 130 strip,
            // 130 - (104 + 26) = 0, so the ghost goes no further.
            movedXDistance = SpeedButtonMenu.ActualWidth - (tempDragDistance + dragGhost.ActualWidth);
          }
        }
        else if (movedXDistance < 0)
        {
          blockDirection = FlowDirection.RightToLeft;
          if (tempDragDistance > Math.Abs(movedXDistance + dragGhostPosition.X))
          {
            movedXDistance = -tempDragDistance;
          }
        }
        var dragMenuItem = sender as MenuItem;
        if (dragMenuItem != null)
        {
          // The cast relies on SpeedButtonMenu.ItemsSource being an
          // ObservableCollection<MenuItem>, which is the only type the methods here assign to it.
          var items = (ObservableCollection<MenuItem>) (SpeedButtonMenu.ItemsSource);
          int itemsIndex = items.IndexOf(dragMenuItem);
          double borderThickness = Window.GetWindow(this).BorderThickness.Left;

          // A real step moves the ghost and clamps its X to half a ghost width inside each end of
          // the strip, in window coordinates less the left border; e.g. strip at window X 200,
          // border 8, width 130 and ghost 26 give 205 to 317.
          if (movedXDistance != 0)
          {
            dragGhostPosition.X += movedXDistance;
            isSpeedMenuItemMoved = true;
            if (dragGhostPosition.X <
                dragGhost.ActualWidth/2 + SpeedButtonMenu.TranslatePoint(new Point(0, 0), currentWindow).X - borderThickness)
            {
              dragGhostPosition.X = dragGhost.ActualWidth/2 + SpeedButtonMenu.TranslatePoint(new Point(0, 0), currentWindow).X - borderThickness;
            }
            else if (dragGhostPosition.X > SpeedButtonMenu.ActualWidth + SpeedButtonMenu.TranslatePoint(new Point(0, 0), currentWindow).X - dragGhost.ActualWidth / 2 - borderThickness)
            { 
              dragGhostPosition.X = SpeedButtonMenu.ActualWidth + SpeedButtonMenu.TranslatePoint(new Point(0, 0), currentWindow).X - dragGhost.ActualWidth / 2 - borderThickness;
            }
          }
          else
          {
            // With a zero step the ghost is placed from the clamped left edge instead; when the
            // pointer did not move at all, blockDirection is null and X stays as it was.
            if (blockDirection == FlowDirection.RightToLeft)
            {
              dragGhostPosition.X = -tempDragDistance + dragGhost.ActualWidth/2 + SpeedButtonMenu.TranslatePoint(new Point(0, 0), Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive)).X - borderThickness;
            }
            else if (blockDirection == FlowDirection.LeftToRight)
            {
              dragGhostPosition.X = tempDragDistance + dragGhost.ActualWidth/2 + SpeedButtonMenu.TranslatePoint(new Point(0, 0), Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive)).X - borderThickness;
            }
            isSpeedMenuItemMoved = true;
          }
          dragGhost.Position = dragGhostPosition;
          MenuItem prevItem = null, nextItem = null;
          double prevItemXPosition = double.NaN;
          double nextItemXPosition = double.NaN;
          // Dragged button's left edge in this control's coordinates, compared with each
          // neighbour's left edge below.
          double dragItemXPosition = dragDistance + SpeedButtonMenu.TranslatePoint(new Point(0, 0), this).X;
          switch (blockDirection)
          {
            case FlowDirection.RightToLeft:

              while (true)
              {
                // Moving left, the button passes a neighbour once the neighbour's left edge plus
                // half the dragged width reaches the drag edge. E.g. with 26-wide buttons and the
                // neighbour at 26, they swap when the drag edge is at 39 or less. The loop
                // repeats, so one fast move can pass several neighbours.
                if (itemsIndex > 0)
                {
                  prevItem = items[itemsIndex - 1];
                  prevItemXPosition = prevItem.TranslatePoint(new Point(), this).X;
                  if (prevItemXPosition + dragMenuItem.ActualWidth / 2 >=
                      dragItemXPosition)
                  {
                    // The storyboard resource is named after the direction, and it is cloned so
                    // each swap gets its own copy to target.
                    var swapAnimation = ((Storyboard)this.FindResource(blockDirection.ToString())).Clone();
                    Storyboard.SetTarget(swapAnimation, prevItem);
                    swapAnimation.Begin();

                    // The strip and SpeedButtonState move together so the stored order stays the
                    // displayed order; the state change does not trigger a rebuild because the
                    // left button is down.
                    items.Move(itemsIndex, itemsIndex - 1);
                    SpeedButtonState.Move(itemsIndex, itemsIndex - 1);
                  }
                  else
                  {
                    break;
                  }
                  // The index is read again because the move has shifted the dragged button.
                  itemsIndex = items.IndexOf(dragMenuItem); 
                }
                else
                {
                  break;
                }
              }
              break;
            case FlowDirection.LeftToRight:

              while (true)
              {
                if (items.Count > itemsIndex + 1)
                {
                  // Moving right, the button passes a neighbour once its own right edge (left edge
                  // plus ghost width) reaches the neighbour's left edge plus half a width; e.g. a
                  // neighbour at 52 with 26-wide buttons swaps when the drag edge reaches 39.
                  nextItem = items[itemsIndex + 1];
                  nextItemXPosition = nextItem.TranslatePoint(new Point(), this).X;
                  if (nextItemXPosition + dragMenuItem.ActualWidth / 2 <=
                      dragItemXPosition + dragGhost.ActualWidth)
                  {
                    var swapAnimation = ((Storyboard)this.FindResource(blockDirection.ToString())).Clone();
                    Storyboard.SetTarget(swapAnimation, nextItem);
                    swapAnimation.Begin();
                    items.Move(itemsIndex, itemsIndex + 1);
                    SpeedButtonState.Move(itemsIndex, itemsIndex + 1);
                  }
                  else
                  {
                    break;
                  }
                  itemsIndex = items.IndexOf(dragMenuItem);
                }
                else
                {
                  break;
                } 
              }

              break;
          }
        }
      }
    }
    private void SpeedMenuItem_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
    {
      var menuItemPanel = sender as UIElement;
      // Capture keeps MouseMove and button-up coming to this button even when the pointer leaves
      // it.
      menuItemPanel.CaptureMouse();
      // The drag starts from the button's current left edge within the strip.
      dragDistance = menuItemPanel.TranslatePoint(new Point(0, 0), SpeedButtonMenu).X;
      dragStartPointX = e.GetPosition(Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive)).X;
      var menuItem = sender as MenuItem;
      // Only one ghost exists at a time, drawn in the adorner layer above this control.
      if (dragGhost == null && menuItem != null)
      {
        var adornerLayer = AdornerLayer.GetAdornerLayer(this);
        SpeedButtonMenu.AllowDrop = true;
        dragGhost = new DragAdorner(menuItem, 1, 1, false); // You can tweak these magic numbers to your liking.
        var positon = new Point();
        double borderThickness = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive).BorderThickness.Left;
        // Initial ghost position comes from the button's top-left in the active window less the
        // window border, moved 16 to the right and down to half this control's height.
        positon.X = menuItem.TranslatePoint(new Point(0, 0), Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive)).X - borderThickness + 16;
        positon.Y = menuItem.TranslatePoint(new Point(0, 0), Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive)).Y + this.Height/2 - Window.GetWindow(this).BorderThickness.Top;
        dragGhost.Position = positon;
        adornerLayer.Add(dragGhost);
        // Opacity 0 instead of collapsing keeps the button's slot, so the strip does not reflow
        // under the ghost.
        menuItem.Opacity = 0;
      }
    }

    private void SpeedMenuItem_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
      // Ends a drag: the start point is reset, the button shown again, the ghost removed and
      // capture released.
      dragStartPointX = double.NaN;
      var dragMenuItem = sender as MenuItem;
      if (dragGhost != null && dragMenuItem != null)
      {
        dragMenuItem.Opacity = 1;
        AdornerLayer adornerLayer = AdornerLayer.GetAdornerLayer(this);
        adornerLayer.Remove(dragGhost);
        dragGhost = null;
      }
      UIElement item = sender as UIElement;
      item.ReleaseMouseCapture();
      // After a drag the click is swallowed and the moved flag cleared for the next press.
      if (isSpeedMenuItemMoved == true)
      {
        e.Handled = true;
        isSpeedMenuItemMoved = false;
      }

      var menuItem = e.OriginalSource as MenuItem;
      // Input not raised by a MenuItem is swallowed; setting Handled here also keeps the check
      // below from reading a null menuItem.
      if (menuItem == null)
      {
        e.Handled = true;
      }

      // A click without a drag on a button with sub-items opens its menu under the button, placed
      // as in OpenContextMenu, and records the button so closing the menu unchecks it. Any other
      // click just unchecks the button.
      if (e.Handled == false && (menuItem.Items.Count > 0))
      {
        menuItem.ContextMenu.HorizontalOffset = 0;
        menuItem.ContextMenu.VerticalOffset = 0;
        menuItem.ContextMenu.Visibility = Visibility.Visible;
        menuItem.ContextMenu.IsOpen = true;
        menuItem.IsChecked = true;

        var positon = menuItem.TranslatePoint(new Point(), ButtonPanel);
        var positon2 = menuItem.ContextMenu.TranslatePoint(new Point(), ButtonPanel);
        menuItem.ContextMenu.HorizontalOffset = positon.X - positon2.X + 0;
        menuItem.ContextMenu.VerticalOffset = menuItem.ActualHeight - (positon2.Y - positon.Y);
        onSpeedButtonControl = menuItem;
        e.Handled = true;
      }
      else if (menuItem != null)
      {
        menuItem.IsChecked = false;
      }
    }

    private void HiddenButtonItem_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
    {
      var item = sender as UIElement;
      // Capture on button-down so the matching button-up reaches this overflow item.
      item.CaptureMouse();
    }

    private void HiddenButtonItem_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
    {
      UIElement item = sender as UIElement;
      item.ReleaseMouseCapture();

      // The click goes through only if it came from a MenuItem and the pointer is still over the
      // item on release; otherwise the event is marked handled and the item does not act.
      var menuItem = e.OriginalSource as MenuItem;
      if (menuItem == null)
      {
        e.Handled = true;
      }
      Point position = Mouse.GetPosition((e.Source as MenuItem));
      HitTestResult hitTestResult = VisualTreeHelper.HitTest(e.Source as MenuItem, position);
      if (!(e.Source as MenuItem).CaptureMouse() || hitTestResult == null)
      {
        e.Handled = true;
      }

      (e.Source as MenuItem).ReleaseMouseCapture();
    }

    /// <summary>
    /// Sent as WM_SYSCOMMAND to the window holding this control, so Windows carries out restore,
    /// move and size as it would from the native menu.
    /// </summary>
    private void MenuRestore_Click(object sender, RoutedEventArgs e)
    {
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_RESTORE), IntPtr.Zero);
    }

    private void MenuMove_Click(object sender, RoutedEventArgs e)
    {
      // SendMessage waits until the host window has processed the command; SC_MOVE and SC_SIZE
      // start the usual keyboard move and size mode.
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_MOVE), IntPtr.Zero);
    }

    private void MenuSize_Click(object sender, RoutedEventArgs e)
    {
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_SIZE), IntPtr.Zero);
    }

    private void MenuMini_Click(object sender, RoutedEventArgs e)
    {
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_MINIMIZE), IntPtr.Zero);
    }

    private void MenuMax_Click(object sender, RoutedEventArgs e)
    {
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_MAXIMIZE), IntPtr.Zero);
    }

    private void MenuClose_Click(object sender, RoutedEventArgs e)
    {
      IntPtr handle = new WindowInteropHelper(Window.GetWindow(this)).Handle;
      NativeHelper.SendMessage(handle, 0x112, new IntPtr(SC_CLOSE), IntPtr.Zero);
    }


    #endregion
    #region set speedbutton menu items
    private void SetCustomMenu()
    {
      // Works on fresh copies of the MenuItem entries of MenuItems.
      var customMenuItems = GetCustomMenuItems();
      if (customMenuItems == null)
      {
        return;
      }
      // CustomMenuItems is rebuilt from scratch with every entry unselected; a source item that is
      // checked is then switched on through SwitchSelectedCommand, which makes it a quick button.
      CustomMenuItems = new ObservableCollection<CustomMenuItem>();
      foreach (MenuItem menuItem in customMenuItems)
      {
        CustomMenuItems.Add(new CustomMenuItem(menuItem, false, SwitchSelectedCommand));

        if (menuItem.IsChecked)
        {
          SwitchSelectedCommand.Execute(menuItem);
        }
      }

      // The source items are then unchecked, so IsChecked only seeds the first quick buttons and
      // later rebuilds do not add them again.
      foreach (var menuItem in MenuItems)
      {
        if (menuItem is MenuItem)
        {
          if (((MenuItem)menuItem).IsChecked)
          {
            ((MenuItem) menuItem).IsChecked=false;
          }
        }
      }

      var speedMenuItems = new ObservableCollection<MenuItem>();

      var items = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
      var hiddenButtonItmes = HiddenButtonMenu.ItemsSource as ObservableCollection<MenuItem>;

      int itemsCount = 0;
      int hiddenButtonItemsCount = 0;

      if (items != null)
      {
        itemsCount = items.Count();
      }
      if (hiddenButtonItmes != null)
      {
        hiddenButtonItemsCount = hiddenButtonItmes.Count();
      }
      // Rebuilds SpeedButtonState from what is shown now, strip then overflow, by looking up each
      // header in the new CustomMenuItems; e.g. MenuItems [A,B,C] with C on the strip and A in
      // overflow give [2,0]. Headers no longer in MenuItems drop out, and with nothing shown the
      // existing SpeedButtonState is kept.
      int speedMenuItemCount = itemsCount + hiddenButtonItemsCount;

      if (speedMenuItemCount > 0)
      {
        var SpeedButtonStateNew = new ObservableCollection<int>();
        for (int i = 0; i < speedMenuItemCount; i++)
        {
          MenuItem oldItem;
          if (i < items.Count)
          {
            oldItem = items[i];
          }
          else
          {
            oldItem = hiddenButtonItmes[i - itemsCount];
          }
          CustomMenuItem customItem =
            CustomMenuItems.FirstOrDefault(c => ((string)c.Header == (string)oldItem.Header));
          if (customItem != null)
          {
            int index = CustomMenuItems.IndexOf(customItem);
            SpeedButtonStateNew.Add(index);
          }
        }
        // Assigning a new collection also runs ResetSpeedButtonState through the property callback
        // before the code below continues.
        SpeedButtonState = SpeedButtonStateNew;
      }
      if (SpeedButtonState != null)
      {
        // Each index within range becomes a quick button on the strip, in SpeedButtonState order.
        // It gets its own sub-item menu, drag handlers that also receive handled events, and the
        // uncheck-on-check handler. Indices past the end of CustomMenuItems are ignored.
        foreach (int index in SpeedButtonState)
        {
          if (index < CustomMenuItems.Count)
          {
            CustomMenuItems[index].IsSelected = true;
            CustomMenuItem customItem = CustomMenuItems[index];
            MenuItem menuItem =
              customMenuItems.FirstOrDefault(i => ((string)i.Header == (string)customItem.Header));
            if (menuItem != null)
            {
              SetSpeedButtonContextMenu(menuItem);
              menuItem.IsChecked = false;

              speedMenuItems.Add(menuItem);
              menuItem.AddHandler(PreviewMouseLeftButtonDownEvent,
                                  new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown), true);
              menuItem.AddHandler(PreviewMouseLeftButtonUpEvent,
                                  new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp), true);
              menuItem.Checked += SpeedButtonCheckedChange;
            }
          }
        }
      }
      // All quick buttons start on the strip with overflow empty; the layout call at the end moves
      // whatever does not fit back into overflow.
      SpeedButtonMenu.ItemsSource = speedMenuItems;

      HiddenButtonMenu.ItemsSource = null;

      CustomButton.ContextMenu.ItemsSource = CustomMenuItems;


      ReSetSpeedMenuTitleElementSize(new Size(Width, Height));
    }

    private void ResetSpeedButtonState()
    {
      // Same rebuild as SetCustomMenu, but driven only by the current SpeedButtonState, with no
      // seeding from IsChecked and no re-reading of the displayed order.
      var customMenuItems = GetCustomMenuItems();
      if (customMenuItems == null)
      {
        return;
      }
      CustomMenuItems = new ObservableCollection<CustomMenuItem>();
      foreach (MenuItem menuItem in customMenuItems)
      {
        CustomMenuItems.Add(new CustomMenuItem(menuItem, false, SwitchSelectedCommand));
      }

      var speedMenuItems = new ObservableCollection<MenuItem>();

      var items = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
      var hiddenButtonItmes = HiddenButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
        if (SpeedButtonState != null)
        {
          for (int i = 0; i < SpeedButtonState.Count; i++)
          {
            int index = SpeedButtonState[i];
            if (index < CustomMenuItems.Count)
            {
              CustomMenuItems[index].IsSelected = true;
              CustomMenuItem customItem = CustomMenuItems[index];
              MenuItem menuItem =
                customMenuItems.FirstOrDefault(aItem => ((string)aItem.Header == (string)customItem.Header));
              if (menuItem != null)
              {
                SetSpeedButtonContextMenu(menuItem);
                menuItem.IsChecked = false;

                speedMenuItems.Add(menuItem);
                menuItem.AddHandler(PreviewMouseLeftButtonDownEvent,
                                    new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown), true);
                menuItem.AddHandler(PreviewMouseLeftButtonUpEvent,
                                    new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp), true);
                menuItem.Checked += SpeedButtonCheckedChange;
                // Raising CanExecuteChanged makes WPF query the command again, so the new button
                // shows the right enabled state.
                if (menuItem.Command is DelegateCommand)
                {
                  var delegateCommand=(DelegateCommand)menuItem.Command;
                  delegateCommand.RaiseCanExecuteChanged();
                }
              }
            }
            else
            {
              // An index past the end of CustomMenuItems is removed from SpeedButtonState, and i
              // steps back to read the same slot again; e.g. with 3 entries, [0,5,2] becomes
              // [0,2].
              SpeedButtonState.Remove(SpeedButtonState[i]);
              i--;
            } 
          }
        }

      SpeedButtonMenu.ItemsSource = speedMenuItems;
      HiddenButtonMenu.ItemsSource = null;
      CustomButton.ContextMenu.ItemsSource = CustomMenuItems;
      ReSetSpeedMenuTitleElementSize(new Size(Width, Height));
    }

    /// <summary>
    /// 把MenuItem的Header,Command,CommandParameter改變成SpeedMenuItem的Header,Command,CommandParameter
    /// </summary>
    /// <returns></returns>
    private ObservableCollection<MenuItem> GetCustomMenuItems()
    {
      // Returns a new list of new MenuItem copies, one per MenuItem in MenuItems and in the same
      // order. Every call makes new objects, so copies from different calls relate only through
      // Header.
      var customMenuItems = new ObservableCollection<MenuItem>();

      foreach (Control control in MenuItems)
      {
        if (!(control is MenuItem))
        {
          continue;
        }
        var speedItem = control as MenuItem;
        var customMenuItem = new MenuItem
                               {
                                 Header = speedItem.Header,
                                 Icon = speedItem.Icon,
                                 Command = speedItem.Command,
                                 CommandParameter = speedItem.CommandParameter
                               };
        // Items without a command are not watched. The remove-then-add stops this handler piling
        // up across the many calls.
        if (customMenuItem.Command != null)
        {
          customMenuItem.Command.CanExecuteChanged -= Command_CanExecuteChanged;
          customMenuItem.Command.CanExecuteChanged += Command_CanExecuteChanged;
        }
        // A copy whose command cannot run now is not checkable; an item without a command counts
        // as runnable.
        if (speedItem.Command == null || speedItem.Command.CanExecute(speedItem.CommandParameter))
        {
          customMenuItem.IsCheckable = true;
        }
        else
        {
          customMenuItem.IsCheckable = false;
        }
        customMenuItem.IsChecked = speedItem.IsChecked;
        // Sub-items are passed on as the same ItemsSource collection; SetSpeedButtonContextMenu
        // copies them later for the quick button's menu.
        customMenuItem.ItemsSource = speedItem.ItemsSource;
        customMenuItems.Add(customMenuItem);
      }
      return customMenuItems;
    }

    private void SetSpeedButtonContextMenu(MenuItem menuItem)
    {
      // Each quick button gets its own ContextMenu, taking Resources and Style from the
      // SpeedMenuContextStyle resource, which must be a ContextMenu.
      menuItem.ContextMenu = new ContextMenu
                             {
                               Resources =
                                 ((System.Windows.Controls.ContextMenu)this.Resources["SpeedMenuContextStyle"]).Resources,
                               Style =
                                 ((System.Windows.Controls.ContextMenu)this.Resources["SpeedMenuContextStyle"]).Style
                             };
      var newItemsSource = new ObservableCollection<Control>();
      // Sub-items are read through ItemsSource, which must then be an
      // ObservableCollection<Control>, and copied before the loop. MenuItems are rebuilt with
      // Header and Command only, separators are recreated, and any other control is reused as it
      // is.
      if (menuItem.Items.Count > 0)
      {
        foreach (Control itemsSource in new ObservableCollection<Control>((ObservableCollection<Control>)menuItem.ItemsSource))
        {
          if (itemsSource is MenuItem)
          {
            newItemsSource.Add(new MenuItem
                               {
                                 Header = ((MenuItem)itemsSource).Header,
                                 Command = ((MenuItem)itemsSource).Command,
                               });
          }
          else if (itemsSource is Separator)
          {
            newItemsSource.Add(new Separator());
          }
          else
          {
            newItemsSource.Add(itemsSource);
          }
        }
      }
      menuItem.ContextMenu.ItemsSource = newItemsSource;
      // Closing this menu unchecks the quick button that opened it.
      menuItem.ContextMenu.Closed += SpeedButtonContextMenuClosed;
    }


    private void ExecuteSwitchSelectedCommand(object obj)
    {
      var menuItem = obj as MenuItem;
      if (menuItem == null)
      {
        return;
      }
      // Closes the customize menu the click came from: the one on CustomButton, or the one inside
      // the overflow popup, which also unchecks the overflow toggle.
      if (CustomButton.IsChecked == true)
      {
        CustomButton.ContextMenu.Visibility = Visibility.Collapsed;
        CustomButton.ContextMenu.IsOpen = false;
        CustomButton.IsChecked = false;
      }
      else if(HiddenCustomButton.IsChecked==true)//HiddenButton有開啟
      {
        HiddenCustomButton.IsChecked = false;
        HiddenButton.IsChecked = false;
        HiddenCustomButton.ContextMenu.Visibility = Visibility.Collapsed;
        HiddenCustomButton.ContextMenu.IsOpen = false;
      }

      // Flips the entry whose header matches the clicked item.
      CustomMenuItem customMenuItem =
         CustomMenuItems.FirstOrDefault(i => (string)i.Header == (string)menuItem.Header);
      if (customMenuItem != null)
      {
        customMenuItem.IsSelected = !customMenuItem.IsSelected;

        var speedMenuItems = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
        if (speedMenuItems == null)
        {
          speedMenuItems = new ObservableCollection<MenuItem>();
        }
        var hiddenButtonMenuItems = HiddenButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
        if (hiddenButtonMenuItems == null)
        {
          hiddenButtonMenuItems = new ObservableCollection<MenuItem>();
        }
        ObservableCollection<MenuItem> customMenuItems = GetCustomMenuItems();

        if (customMenuItem.IsSelected)
        {
          MenuItem speedMenuItem =
            customMenuItems.FirstOrDefault(i => ((string)i.Header == (string)customMenuItem.Header));
          int index;
          // While overflow is hidden the new button goes at the strip end; while overflow shows,
          // it goes at the overflow end instead, which keeps SpeedButtonState (strip then
          // overflow) in display order.
          if (HiddenButton.Visibility == System.Windows.Visibility.Collapsed)
          {
            SetSpeedButtonContextMenu(speedMenuItem);
            speedMenuItem.IsChecked = false;

            speedMenuItems.Add(speedMenuItem);
            speedMenuItem.AddHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown), true);
            speedMenuItem.AddHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp), true);
            
            speedMenuItem.Checked += SpeedButtonCheckedChange;
            // The position among the fresh copies equals the position in CustomMenuItems, since
            // both follow the MenuItem order of MenuItems.
            index = customMenuItems.IndexOf(speedMenuItem);
          }
          else
          {
            // Overflow items get the capture-and-release handlers instead of the drag handlers,
            // and no sub-item menu.
            hiddenButtonMenuItems.Add(speedMenuItem);
            speedMenuItem.AddHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonDown), true);
            speedMenuItem.AddHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonUp), true);
            speedMenuItem.Checked += SpeedButtonCheckedChange;
            index = customMenuItems.IndexOf(speedMenuItem);
          }
          SpeedButtonState.Add(index);
        }
        else
        {
          MenuItem menuItem1 =
            speedMenuItems.FirstOrDefault(i => ((string) i.Header == (string) customMenuItem.Header));
          MenuItem hiddenButtonItem =
            hiddenButtonMenuItems.FirstOrDefault(i => ((string) i.Header == (string) customMenuItem.Header));

          int index;

          // The SpeedButtonState slot follows display order: a strip item's slot is its strip
          // index, and an overflow item's slot is the strip count plus its overflow index; e.g. 3
          // on the strip and the second overflow item give slot 4.
          if (menuItem1 != null)
          {
            index = speedMenuItems.IndexOf(menuItem1);
            speedMenuItems.Remove(menuItem1);
            SpeedButtonState.Remove(SpeedButtonState[index]);
          }
          else if (hiddenButtonItem != null)
          {
            index = speedMenuItems.Count() + hiddenButtonMenuItems.IndexOf(hiddenButtonItem);
            hiddenButtonMenuItems.Remove(hiddenButtonItem);
            SpeedButtonState.Remove(SpeedButtonState[index]);
          }
        }

        // Asks the clicked command to re-query, so buttons bound to it refresh their enabled
        // state.
        if (menuItem.Command is DelegateCommand)
        {
          DelegateCommand delegateCommand = (DelegateCommand)menuItem.Command;
          delegateCommand.RaiseCanExecuteChanged();
        }
        // The lists are reassigned and laid out again, so an added button that does not fit moves
        // to overflow.
        SpeedButtonMenu.ItemsSource = speedMenuItems;
        HiddenButtonMenu.ItemsSource = hiddenButtonMenuItems;
        ReSetSpeedMenuTitleElementSize(new Size(Width, Height));
      }
    }

    private void Command_CanExecuteChanged(object sender, EventArgs e)
    {
      // Runs whenever a watched command may have changed whether it can run. For each MenuItem
      // with a command, it updates the shown copy with the same header, looking on the strip first
      // and then in overflow.
      var speedMenuItems = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
      if (speedMenuItems == null)
      {
        speedMenuItems = new ObservableCollection<MenuItem>();
      }
      var hiddenButtonMenuItems = HiddenButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
      if (hiddenButtonMenuItems == null)
      {
        hiddenButtonMenuItems = new ObservableCollection<MenuItem>();
      }
      foreach (Control control in MenuItems)
      {
        if (!(control is MenuItem))
        {
          continue;
        }
        var item = control as MenuItem;
        if (item.Command == null)
        {
          continue;
        }
        MenuItem speedItem = speedMenuItems.FirstOrDefault(i => (string)i.Header == (string)item.Header);

        if (speedItem != null)
        {
          // When the command can run, the copy gets it back and becomes checkable. When it cannot,
          // Command and CommandParameter are cleared and the copy is not checkable. The source
          // command keeps this handler through GetCustomMenuItems, so a later change restores it.
          if (item.Command.CanExecute(item.CommandParameter))
          {
            speedItem.Command = item.Command;
            speedItem.CommandParameter = item.CommandParameter;
            speedItem.Command.CanExecuteChanged -= Command_CanExecuteChanged;
            speedItem.Command.CanExecuteChanged += Command_CanExecuteChanged;
            speedItem.IsCheckable = true;
          }
          else
          {
            speedItem.Command = null;
            speedItem.CommandParameter = null;
            speedItem.IsCheckable = false;
          }
        }
        else
        {
          speedItem = hiddenButtonMenuItems.FirstOrDefault(i => (string)i.Header == (string)item.Header);
          if (speedItem != null)
          {
            if (item.Command.CanExecute(item.CommandParameter))
            {
              speedItem.Command = item.Command;
              speedItem.CommandParameter = item.CommandParameter;
              speedItem.Command.CanExecuteChanged -= Command_CanExecuteChanged;
              speedItem.Command.CanExecuteChanged += Command_CanExecuteChanged;
              speedItem.IsCheckable = true;
            }
            else
            {
              speedItem.Command = null;
              speedItem.CommandParameter = null;
              speedItem.IsCheckable = false;
            }
          }
        }
      }
    }


    #endregion
    #region set speedbutton Menu items size

    private void ReSetSpeedMenuTitleElementSize(Size availableSize)
    {
      double windowButtonPanelWidth;
      // Caption panel width: 36 with only the close button, 108 otherwise.
      if (CaptionButtonVisibility == ButtonVisibility.CloseButtonOnly)
      {
        windowButtonPanelWidth = 12*3;
      }
      else
      {
        windowButtonPanelWidth = 12*9;
      }
      double ret = availableSize.Width - windowButtonPanelWidth;
      // fix holds the menu button plus the customize button, 27 + 16 = 43.
      double fix = menuButtonWidth + customButtonWidth;

      if (MenuItems.Count > 0)
      {
        // With menu items present the title keeps 60 and the rest can hold quick buttons; e.g.
        // width 500 with all caption buttons leaves 500 - 108 - 60 = 332, then 289 after the 43,
        // room for 289 / 26 = 11.1, rounded to 11 buttons.
        ret = availableSize.Width - windowButtonPanelWidth - titleTextBlockMinWidth;
        if (ret > fix)
        {
          double speeds = ret - fix;
          double ItemsCC = speeds/speedButtonWidth;
          var customMenuItems = GetCustomMenuItems();
          var speedMenuItems = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
          if (speedMenuItems == null)
          {
            speedMenuItems = new ObservableCollection<MenuItem>();
          }
          var hiddenButtonMenuItems = HiddenButtonMenu.ItemsSource as ObservableCollection<MenuItem>;
          if (hiddenButtonMenuItems == null)
          {
            hiddenButtonMenuItems = new ObservableCollection<MenuItem>();
          }
          // When more buttons fit than are shown, items move from the front of overflow to the
          // strip end, each as the matching fresh copy with a sub-item menu and drag handlers.
          if (Math.Round(ItemsCC, 0) > speedMenuItems.Count())
          {
            while (Math.Round(ItemsCC, 0) - speedMenuItems.Count() > 0)
            {
              if (hiddenButtonMenuItems.Count > 0)
              {
                MenuItem hiddenButtonFristItem = hiddenButtonMenuItems[0];
                MenuItem customMenuItem =
                  customMenuItems.FirstOrDefault(i => (string)i.Header == (string)hiddenButtonFristItem.Header);
                hiddenButtonMenuItems.Remove(hiddenButtonFristItem);
                speedMenuItems.Add(customMenuItem);
                SetSpeedButtonContextMenu(customMenuItem);
                customMenuItem.RemoveHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonDown));
                customMenuItem.RemoveHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonUp));
                customMenuItem.AddHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown), true);
                customMenuItem.AddHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp), true);
                customMenuItem.Checked -= SpeedButtonCheckedChange;
                customMenuItem.Checked += SpeedButtonCheckedChange;
              }
              else
              {
                break;
              }
            }
          }
          // Then, while the title would get less than 60, the last strip button moves to the front
          // of overflow and the overflow toggle replaces CustomButton. E.g. width 300 with 6
          // buttons: newFix 199 leaves -7, one move leaves 19, two leave 45 and three leave 71, so
          // 3 stay on the strip.
          double newFix = fix + speedMenuItems.Count()*speedButtonWidth;
          ret = availableSize.Width - windowButtonPanelWidth - newFix;
          while (ret < titleTextBlockMinWidth)
          {
            if (HiddenButton.Visibility==Visibility.Collapsed)
            {
              HiddenButton.Visibility = Visibility.Visible;
              CustomButton.Visibility = Visibility.Collapsed;
              CustomButton.ContextMenu.ItemsSource = null;
              HiddenCustomButton.ContextMenu.ItemsSource = CustomMenuItems;
            }
            if (speedMenuItems.Count > 0)
            {
              MenuItem speedMenuLastItem = speedMenuItems[speedMenuItems.Count - 1];
              MenuItem speedMenuLastCustomItem =
               customMenuItems.FirstOrDefault(i => (string)i.Header == (string)speedMenuLastItem.Header);
              speedMenuItems.Remove(speedMenuLastItem);
              hiddenButtonMenuItems.Insert(0, speedMenuLastCustomItem);
              speedMenuLastCustomItem.RemoveHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonDown));
              speedMenuLastCustomItem.RemoveHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(SpeedMenuItem_MouseLeftButtonUp));
              speedMenuLastCustomItem.AddHandler(PreviewMouseLeftButtonDownEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonDown), true);
              speedMenuLastCustomItem.AddHandler(PreviewMouseLeftButtonUpEvent, new MouseButtonEventHandler(HiddenButtonItem_MouseLeftButtonUp), true);
              speedMenuLastCustomItem.Checked -= SpeedButtonCheckedChange;
              speedMenuLastCustomItem.Checked += SpeedButtonCheckedChange;
              newFix = newFix - speedButtonWidth;
            }
            else
            {
              break;
            }
            ret = availableSize.Width - windowButtonPanelWidth - newFix;
          }
          // The customize list sits on exactly one button: on CustomButton when overflow is empty,
          // otherwise on HiddenCustomButton inside the overflow popup.
          if (hiddenButtonMenuItems.Count == 0)
          {
            HiddenButton.Visibility = Visibility.Collapsed;
            CustomButton.Visibility = Visibility.Visible;
            HiddenCustomButton.ContextMenu.ItemsSource = null;
            CustomButton.ContextMenu.ItemsSource = CustomMenuItems;
          }
          else
          {
            HiddenButton.Visibility = Visibility.Visible;
            CustomButton.Visibility = Visibility.Collapsed;
            CustomButton.ContextMenu.ItemsSource = null;
            HiddenCustomButton.ContextMenu.ItemsSource = CustomMenuItems;
          }
          SpeedButtonMenu.ItemsSource = speedMenuItems;
          HiddenButtonMenu.ItemsSource = hiddenButtonMenuItems;
          // The button panel is sized for the fixed buttons plus the strip, and ret becomes what
          // remains for the title.
          ButtonPanel.Width = newFix;
          ButtonPanel.Visibility = Visibility.Visible;
          ret = availableSize.Width - windowButtonPanelWidth - newFix;
        }
        else
        {
          // Too narrow even for the fixed buttons: the panel is hidden and the title may use all
          // but the caption panel.
          ButtonPanel.Visibility = Visibility.Collapsed;
          ret = availableSize.Width - windowButtonPanelWidth;
        }

        ObservableCollection<MenuItem> items = SpeedButtonMenu.ItemsSource as ObservableCollection<MenuItem>;

        FormattedText formattedTitleText;
        if (items == null)
        {
          items = new ObservableCollection<MenuItem>();
        }
        // The title is measured as formatted text; the brush plays no part in the width.
        formattedTitleText = new FormattedText(TitleTextBlock.Text, CultureInfo.CurrentCulture,
                                               FlowDirection.LeftToRight,
                                               new Typeface(TitleTextBlock.FontFamily, TitleTextBlock.FontStyle,
                                                            TitleTextBlock.FontWeight,
                                                            TitleTextBlock.FontStretch),
                                               TitleTextBlock.FontSize,
                                               Brushes.Green);


        // If the title can sit centred across the whole control, clear of the button panel on the
        // left and the caption panel on the right, its left margin reaches that centre. E.g. width
        // 800, text 100 and 5 quick buttons give 350 - (130 + 43) = 177.
        if (availableSize.Width / 2 - formattedTitleText.Width / 2 - (items.Count * speedButtonWidth + fix) > 0 && availableSize.Width / 2 - formattedTitleText.Width / 2 - windowButtonPanelWidth > 0)
        {
          TitleTextBlock.Width = double.NaN;
          TitleTextBlock.Margin = new Thickness(availableSize.Width / 2 - formattedTitleText.Width / 2 - (items.Count * speedButtonWidth + fix),
                                                0, 0, 0);
          TitleTextBlock.Visibility = Visibility.Visible;
        }
        else 
        {
          // Otherwise the title fills the remaining width, left-aligned. With 60 or less left it
          // takes exactly 60 beside a visible button panel, or whatever is left without one, and
          // it is hidden when nothing is left.
          if (ret > titleTextBlockMinWidth)
          {
            TitleTextBlock.Width = ret;
            TitleTextBlock.Margin = new Thickness(0, 0, 0, 0);
            TitleTextBlock.Visibility = Visibility.Visible;
          }
          else if(ret>0)
          {
            if (ButtonPanel.Visibility == System.Windows.Visibility.Visible)
            {
              TitleTextBlock.Width = titleTextBlockMinWidth;
              TitleTextBlock.Margin = new Thickness(0,0, 0, 0);
            }
            else
            {
              TitleTextBlock.Width = ret;
              TitleTextBlock.Margin = new Thickness(0,0, 0, 0);
            }
          }
          else
          {
            TitleTextBlock.Visibility = Visibility.Collapsed;
          }
        }
      }
      else
      {
        // With no menu items only the fixed buttons compete with the title. If between 0 and 60
        // remains after them, the buttons go and the title takes everything. Above 60, both show.
        // Exactly 60, or nothing left after the buttons, falls to the plain cases below.
        double retWithoutFix = ret - fix;
        if (retWithoutFix < titleTextBlockMinWidth && retWithoutFix > 0)
        {
          TitleTextBlock.Width = availableSize.Width - windowButtonPanelWidth;
          ButtonPanel.Visibility = Visibility.Collapsed;
          TitleTextBlock.Visibility = Visibility.Visible;
        }
        else if (retWithoutFix > titleTextBlockMinWidth)
        {
          HiddenCustomButton.ContextMenu.ItemsSource = null;
          CustomButton.ContextMenu.ItemsSource = CustomMenuItems;
          HiddenButton.Visibility = Visibility.Collapsed;
          CustomButton.Visibility = Visibility.Visible;
          TitleTextBlock.Width = retWithoutFix;
          ButtonPanel.Width = fix;
          ButtonPanel.Visibility = Visibility.Visible;
          TitleTextBlock.Visibility = Visibility.Visible;
        }
        else if (ret > 0)
        {
          TitleTextBlock.Width = ret;
          TitleTextBlock.Visibility = Visibility.Visible;
        }
        else
        {
          TitleTextBlock.Visibility = Visibility.Collapsed;
        }
      }
      // MeasureOverride reads this width right after this call returns.
      WindowButonPanel.Width = windowButtonPanelWidth;
    }

    #endregion

    #region set Styles

    private void SetWindowBorderThickness()
    {
      // Does nothing until the owner's border thickness has been captured after Loaded.
      if (ownerThickness != null)
      {
        // While maximized the window border becomes 8 on every side; in any other state the
        // captured original comes back.
        if (Window.GetWindow(this).WindowState == WindowState.Maximized)
        {
          Window.GetWindow(this).BorderThickness = fullScreenThickness;
        }
        else
        {
          Window.GetWindow(this).BorderThickness = (Thickness)ownerThickness;
        }
      }
    }

    private void SetCaptionButtonVisibility()
    {
      // Each caption button shows when its bit is set: with CloseButtonOnly (1) only close, with
      // AllButton (7) all three. The ButtonType casts test bits that ButtonVisibility has no name
      // for.
      if ((speedMenuTitle.CaptionButtonVisibility & ButtonVisibility.CloseButtonOnly) ==ButtonVisibility.CloseButtonOnly)
      {
        speedMenuTitle.CloseWindowButton.Visibility = Visibility.Visible;
      }
      else
      {
        speedMenuTitle.CloseWindowButton.Visibility = Visibility.Collapsed;
      }

      if (((speedMenuTitle.CaptionButtonVisibility & (ButtonVisibility)ButtonType.Maximum)==(ButtonVisibility)ButtonType.Maximum))
      {
        // Maximize and restore share one slot: restore shows while maximized, maximize otherwise.
        if (Window.GetWindow(this).WindowState == WindowState.Maximized)
        {
          MaximumWindowButton.Visibility = Visibility.Collapsed;
          ResizeWindowButton.Visibility = Visibility.Visible;
        }
        else
        {
          MaximumWindowButton.Visibility = Visibility.Visible;
          ResizeWindowButton.Visibility = Visibility.Collapsed;
        }
      }
      else
      {
        speedMenuTitle.MaximumWindowButton.Visibility = Visibility.Collapsed;
        speedMenuTitle.ResizeWindowButton.Visibility = Visibility.Collapsed;
      }

      if ((speedMenuTitle.CaptionButtonVisibility & (ButtonVisibility)ButtonType.Minimum) ==(ButtonVisibility)ButtonType.Minimum)
      {
        speedMenuTitle.MinimamWindowButton.Visibility = Visibility.Visible;
      }
      else
      {
        speedMenuTitle.MinimamWindowButton.Visibility = Visibility.Collapsed;
      }
    }

    private void SetCustomSystemMenu()
    {
      // Enables the custom system menu entries like the native menu: in Normal everything except
      // Restore, and in Maximized only Restore, Minimize and Close. Minimized leaves the previous
      // settings in place.
      switch (Window.GetWindow(this).WindowState)
      {
        case WindowState.Normal:
          menuRestore.IsEnabled = false;
          menuMove.IsEnabled = true;
          menuSize.IsEnabled = true;
          menuMini.IsEnabled = true;
          menuMax.IsEnabled = true;
          menuClose.IsEnabled = true;
          break;
        case WindowState.Maximized:
          menuRestore.IsEnabled = true;
          menuMove.IsEnabled = false;
          menuSize.IsEnabled = false;
          menuMini.IsEnabled = true;
          menuMax.IsEnabled = false;
          menuClose.IsEnabled = true;
          break;
        case WindowState.Minimized:
          
          break;
      }
    }

    #endregion
    #endregion
  }
}
