/*
 * Makes the attached element a drop target during a drag. Loaded enables AllowDrop and adds a
 * DragOver handler, and Unloaded removes that handler. The handler shows Copy for file-drop data
 * and Move for anything else, then marks the event handled.
 */
using System.Windows;
using System.Windows.Interactivity;

namespace SolveRex.View.Behaviors
{
    /// <summary>
    /// ドロップビヘイビア
    /// </summary>
    public class FrameworkElementDropBehavior : Behavior<FrameworkElement>
    {
        #region Behavior<FrameworkElement>

        /// <summary>
        /// Behaviorの下地を作る
        /// </summary>
        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedObject.Loaded += (AssociatedObject_Loaded);
            AssociatedObject.Unloaded += (AssociatedObject_Unloaded);
        }


        /// <summary>
        /// Loadedイベント(AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Loaded(object sender, RoutedEventArgs e)
        {
            // The element must have AllowDrop set to receive drag events at all.
            AssociatedObject.AllowDrop = true;
            AssociatedObject.AddHandler(UIElement.DragOverEvent, new DragEventHandler(AssociatedObject_DragOver));
        }

        /// <summary>
        /// Unloadedイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Unloaded(object sender, RoutedEventArgs e)
        {
            AssociatedObject.RemoveHandler(UIElement.DragOverEvent, new DragEventHandler(AssociatedObject_DragOver));
        }

        /// <summary>
        /// DragOverイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_DragOver(object sender, DragEventArgs e)
        {
            // Copy and Move match the effects FrameworkElementDragBehavior allows for file-drop
            // and plain DataContext drags. Marking the event handled stops a DragOver handler on
            // an enclosing scope, if it skips handled events, from overriding this effect.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effects = DragDropEffects.Copy;
            }
            else
            {
                e.Effects = DragDropEffects.Move;
            }

            e.Handled = true;
        }

        #endregion

    }
}
