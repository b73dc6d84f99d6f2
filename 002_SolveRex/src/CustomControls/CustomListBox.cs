/*
 * A ListBox that copies its selection into a bindable SelectedItemsList and runs a bound command
 * after every selection change. It also turns mouse-wheel movement into horizontal page scrolling.
 */
using System.Collections;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using SolveRex.ViewModel;

namespace SolveRex.CustomControls
{
  public class CustomListBox : ListBox
  {
    public static readonly DependencyProperty SelectedItemsListProperty = DependencyProperty.Register("SelectedItemsList", typeof(IList), typeof(CustomListBox), new PropertyMetadata(null));
    public IList SelectedItemsList
    {
      get { return (IList)GetValue(SelectedItemsListProperty); }
      set { SetValue(SelectedItemsListProperty, value); }
    }

    public static readonly DependencyProperty SelectedItemChangedCommandProperty = DependencyProperty.Register("SelectedItemChangedCommand", typeof(DelegateCommand), typeof(CustomListBox), new PropertyMetadata(null));
    public DelegateCommand SelectedItemChangedCommand
    {
      get { return (DelegateCommand)GetValue(SelectedItemChangedCommandProperty); }
      set { SetValue(SelectedItemChangedCommandProperty, value); }
    }

    public CustomListBox() : base()
    {
      this.SelectionChanged += CustomListBox_SelectionChanged;
      this.PreviewMouseWheel += CustomListBox_PreviewMouseWheel;
    }

    private void CustomListBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
      if (this.SelectedItemsList != null)
      {
        // The bound list is cleared and refilled rather than patched, so afterward it holds
        // exactly the current SelectedItems in the ListBox's order.
        this.SelectedItemsList.Clear();
        foreach (var item in this.SelectedItems)
        {
          this.SelectedItemsList.Add(item);
        }
      }
      // The command runs with a null parameter on every change, even when no list is bound.
      SelectedItemChangedCommand?.Execute(null);
    }

    private void CustomListBox_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
    {
      // The template is expected to have a Border as its first visual child wrapping the
      // ScrollViewer; with any other layout the handler returns without scrolling.
      ScrollViewer scrollViewer = (VisualTreeHelper.GetChild(this, 0) as Border)?.Child as ScrollViewer;
      if (scrollViewer == null)
      {
        return;
      }

      // Wheel up, a positive Delta, pages left and wheel down pages right; the event is not marked
      // handled.
      if (e.Delta > 0)
      {
        scrollViewer.PageLeft();
      }
      else
      {
        scrollViewer.PageRight();
      }
    }
  }
}
