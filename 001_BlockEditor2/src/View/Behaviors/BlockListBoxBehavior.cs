/*
 * Keeps a list of BlockItem objects in step with a ListBox's selection: attaching subscribes to
 * SelectionChanged, detaching unsubscribes, and each change rebuilds SelectedItems from the
 * previous list plus the added items minus the removed ones.
 */
namespace BlockEditor2.View.Behaviors;

using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using ViewModel;

public class BlockListBoxBehavior : Behavior<ListBox>
{
    /// <summary>
    /// Registered with type IList while the wrapper casts to IList&lt;BlockItem&gt;, so a value set
    /// here must be both, as a List&lt;BlockItem&gt; is.
    /// </summary>
    private static readonly DependencyProperty SelectedItemsProperty
        = DependencyProperty.RegisterAttached("SelectedItems",
                                              typeof(IList),
                                              typeof(BlockListBoxBehavior));

    public IList<BlockItem> SelectedItems
    {
        get => (IList<BlockItem>)this.GetValue(SelectedItemsProperty);
        set => this.SetValue(SelectedItemsProperty, value);
    }

    protected override void OnAttached()
    {
        base.OnAttached();
        if (this.AssociatedObject is ListBox listBox)
        {
            listBox.SelectionChanged += new SelectionChangedEventHandler(List_SelectionChanged);
        }
    }

    protected override void OnDetaching()
    {
        if (this.AssociatedObject is ListBox listBox)
        {
            listBox.SelectionChanged -= List_SelectionChanged;
        }
        base.OnDetaching();
    }

    private void List_SelectionChanged(object sender, SelectionChangedEventArgs e)
    {
        if (this.SelectedItems == null)
        {
            this.SelectedItems = new List<BlockItem>();
        }
        // Works on a copy and assigns a new list at the end, so the property gets a new reference
        // and its change notification fires; every added or removed item must be a BlockItem or
        // the casts throw.
        var collection = new List<BlockItem>(this.SelectedItems);

        foreach (var m in e.AddedItems)
        {
            collection.Add((BlockItem)m);
        }
        foreach (var m in e.RemovedItems)
        {
            collection.Remove((BlockItem)m);
        }
        this.SelectedItems = collection;
    }
}
