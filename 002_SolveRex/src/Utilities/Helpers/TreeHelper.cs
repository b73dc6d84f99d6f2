/*
 * Searches the WPF visual tree around an element for the nearest ancestor or the first descendant
 * of a given type, optionally also requiring a matching Name. The named upward search repeats the
 * typed upward step until a name matches. The named downward search repeats the typed depth-first
 * descent and checks names along the way. Exceptions become null results, so null means both "not
 * found" and "the tree could not be walked".
 */
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Animation;

namespace SolveRex.Utilities.Helpers
{
    public class TreeHelper {

        #region VisualTreeParent
        /// <summary>
        /// Returns the nearest ancestor of type T, never d itself, by recursing one GetParent step
        /// at a time; at the root the parent is null and the next call stops at the null check.
        /// </summary>
        public static T FindVisualParent<T>(DependencyObject d) where T : DependencyObject
        {
            if (d == null) return null;

            try
            {
                DependencyObject v = VisualTreeHelper.GetParent(d);

                if (v != null && v is T) return v as T;

                T foundElement = FindVisualParent<T>(v);
                if (foundElement != null)
                {
                    return foundElement;
                }
                else
                {
                    return null;
                }
            }
            catch
            {
                //ビジュアルツリーのルートにDependencyObjectが到達した場合
                if (d is FrameworkElement)
                {
                    //FEを使う場合
                    FrameworkElement fe = (FrameworkElement)d;
                    // GetParent throws for an object that is not a Visual or Visual3D. For a
                    // FrameworkElement the search then continues through its logical Parent; for
                    // anything else it gives up with null.
                    if (fe.Parent is T)
                    {
                        return fe.Parent as T;
                    }
                    else
                    {
                        return FindVisualParent<T>(fe.Parent);
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Each pass resumes from the last T ancestor found. For example, with T Grid and name
        /// "Root", a Grid named "Inner" is skipped and the search carries on above it.
        /// </summary>
        public static T FindVisualParent<T>(DependencyObject d, string name) where T : DependencyObject
        {
            DependencyObject focus = d;
            while (true)
            {
                DependencyObject parent = FindVisualParent<T>(focus);

                if (parent == null)
                {
                    return null;
                }
                else
                {
                    if (parent is FrameworkElement)
                    {
                        if (((FrameworkElement)parent).Name == name)
                        {
                            return parent as T;
                        }
                    }
                    else
                    {
                        // A T ancestor that is not a FrameworkElement has no Name to compare, so
                        // the search stops with null instead of looking further up.
                        return null;
                    }

                    focus = parent;
                }
            }
        }

        #endregion

        #region VisualTreeChildren
        /// <summary>
        /// Searches depth-first in child index order and tests each child before descending into
        /// it, so a T deep in an earlier branch wins over a shallower one in a later branch.
        /// </summary>
        public static T FindVisualChild<T>(DependencyObject d) where T : DependencyObject
        {
            if (d == null) return null;


            try
            {
                int childrenCount = VisualTreeHelper.GetChildrenCount(d);

                for (int i = 0; i < childrenCount; i++)
                {
                    DependencyObject v = VisualTreeHelper.GetChild(d, i);

                    if (v != null && v is T) return v as T;

                    T foundElement = FindVisualChild<T>(v);
                    if (foundElement != null)
                    {
                        return foundElement;
                    }
                }

                return null;
            }
            catch
            {
                return null;
            }
        }

        public static T FindVisualChild<T>(DependencyObject d, string name) where T : DependencyObject
        {

            if (d == null)
            {
                return null;
            }

            try
            {
                int childrenCount = VisualTreeHelper.GetChildrenCount(d);

                for (int i = 0; i < childrenCount; i++)
                {
                    DependencyObject v = VisualTreeHelper.GetChild(d, i);

                    if (v != null && v is T)
                    {
                        if (v is FrameworkElement)
                        {
                            if (((FrameworkElement)v).Name == name)
                            {
                                return v as T;
                            }
                        }
                        else
                        {
                            // A T child that is not a FrameworkElement ends this parent's loop
                            // with null; the caller one level up treats that as not found and
                            // moves on to its own next child.
                            return null;
                        }
                    }

                    // A T child whose Name differs is still searched below, so a matching
                    // descendant inside it can be returned.
                    T foundElement = FindVisualChild<T>(v,name);
                    if (foundElement != null)
                    {
                        return foundElement;
                    }
                }

                return null;
            }
            catch
            {
                return null;
            }
        }

        #endregion

    }
}
