/*
 * A checkbox that acts as the parent of a collection of child checkboxes. Its own tri-state value
 * is derived from the visible children, and clicking it checks or unchecks all children at once.
 * Setting ChildrenItemsSource subscribes to each child's Checked, Unchecked and IsVisibleChanged
 * events and to the collection's CollectionChanged event. Every one of those events leads to
 * SetIsCheckedProperty, which recomputes the parent value.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace SolveRex.CustomControls
{
  public class CustomCheckBox : CheckBox
  {
    /// <summary>
    /// Replacing this collection moves all child and collection subscriptions from the old value to
    /// the new one through the change callback.
    /// </summary>
    public static readonly DependencyProperty ChildrenItemsSourceProperty =
      DependencyProperty.Register("ChildrenItemsSource", typeof(ObservableCollection<CheckBox>), typeof(CustomCheckBox), new PropertyMetadata(null, ChildrenItemsSourcePropertyChanged));

    public ObservableCollection<CheckBox> ChildrenItemsSource
    {
      get { return (ObservableCollection<CheckBox>)GetValue(ChildrenItemsSourceProperty); }
      set { SetValue(ChildrenItemsSourceProperty, value); }
    }

    protected override void OnClick()
    {
      // The value is captured before the base toggle so the branch reflects what the user saw when
      // clicking, not the toggled result.
      bool? preValue = this.IsChecked;
      base.OnClick();

      // デフォルトだと親チェックボックスをクリックしていない状態に戻る動きをします
      // クリックをした時の挙動を変更するためデフォルトの挙動を打ち消します
      if (preValue == true)
      {
        // Each child's Unchecked handler is detached while it is changed, so SetIsCheckedProperty
        // does not recompute the parent from a half-updated set of children; hidden children are
        // unchecked too.
        foreach (var child in ChildrenItemsSource)
        {
          child.Unchecked -= ChildrenCheckBoxChanged;
          child.IsChecked = false;
          child.Unchecked += ChildrenCheckBoxChanged;
        }
      }
      else
      {
        foreach (var child in ChildrenItemsSource)
        {
          child.Checked -= ChildrenCheckBoxChanged;
          child.IsChecked = true;
          child.Checked += ChildrenCheckBoxChanged;
        }
        // Forcing true here makes a click from the unchecked or mixed state always end checked,
        // whatever value the base toggle chose.
        this.IsChecked = true;
      }
    }

    private static void ChildrenItemsSourcePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
    {
      CustomCheckBox customCheckBox = d as CustomCheckBox;
      if (customCheckBox != null)
      {
        ObservableCollection<CheckBox> oldChildren = e.OldValue as ObservableCollection<CheckBox>;
        if (oldChildren != null)
        {
          // Handlers come off the old children so a dropped collection no longer drives this
          // parent.
          foreach (var child in oldChildren)
          {
            child.Checked -= customCheckBox.ChildrenCheckBoxChanged;
            child.Unchecked -= customCheckBox.ChildrenCheckBoxChanged;
            child.IsVisibleChanged -= customCheckBox.CheckBox_IsVisibleChanged;
          }
        }
        if (customCheckBox.ChildrenItemsSource != null)
        {
          foreach (var child in customCheckBox.ChildrenItemsSource)
          {
            // Removing before adding keeps exactly one subscription per child, even when a child
            // was already hooked, for example because it was also in the old collection.
            child.Checked -= customCheckBox.ChildrenCheckBoxChanged;
            child.Unchecked -= customCheckBox.ChildrenCheckBoxChanged;
            child.IsVisibleChanged -= customCheckBox.CheckBox_IsVisibleChanged;
            child.Checked += customCheckBox.ChildrenCheckBoxChanged;
            child.Unchecked += customCheckBox.ChildrenCheckBoxChanged;
            child.IsVisibleChanged += customCheckBox.CheckBox_IsVisibleChanged;
          }
        }

        // The CollectionChanged subscription follows the property value, so only the current
        // collection can trigger a re-sync.
        ObservableCollection<CheckBox> oldCollection = (ObservableCollection<CheckBox>)e.OldValue;
        if (oldCollection != null)
        {
          oldCollection.CollectionChanged -= customCheckBox.CheckBoxCollectionChanged;
        }
        ObservableCollection<CheckBox> newCollection = (ObservableCollection<CheckBox>)e.NewValue;
        if (newCollection != null)
        {
          newCollection.CollectionChanged += customCheckBox.CheckBoxCollectionChanged;
        }
      }
    }

    private void CheckBoxCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
    {
      ObservableCollection<CheckBox> currentChildrenCheckBoxes = sender as ObservableCollection<CheckBox>;
      // On any add, remove or reset, every child now in the collection is re-subscribed, again
      // with remove-then-add to avoid double handlers, and then the parent value is recomputed.
      foreach (var child in currentChildrenCheckBoxes)
      {
        child.Checked -= ChildrenCheckBoxChanged;
        child.Unchecked -= ChildrenCheckBoxChanged;
        child.IsVisibleChanged -= CheckBox_IsVisibleChanged;
        child.Checked += ChildrenCheckBoxChanged;
        child.Unchecked += ChildrenCheckBoxChanged;
        child.IsVisibleChanged += CheckBox_IsVisibleChanged;
      }
      SetIsCheckedProperty();
    }

    private void CheckBox_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
    {
      // Visibility matters because SetIsCheckedProperty counts only visible children.
      SetIsCheckedProperty();
    }

    private void ChildrenCheckBoxChanged(object sender, RoutedEventArgs e)
    {
      SetIsCheckedProperty();
    }

    private void SetIsCheckedProperty()
    {
      // Only children whose Visibility is Visible count. If none are visible the result is false,
      // if all are checked it is true, and if all are unchecked it is false; any other mix gives
      // null. For example, visible children true, false, true give null; once the false one is
      // collapsed the result becomes true.
      List<CheckBox> childrenItemsSource = ChildrenItemsSource.Where(x => x.Visibility == Visibility.Visible).ToList();
      if (childrenItemsSource.Count == 0)
      {
        IsChecked = false;
      }
      else if (childrenItemsSource.All(i => i.IsChecked == true))
      {
        IsChecked = true;
      }
      else if (childrenItemsSource.All(i => i.IsChecked == false))
      {
        IsChecked = false;
      }
      else
      {
        IsChecked = null;
      }
    }
  }

}
