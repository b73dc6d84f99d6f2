/*
 * Lets a Grid's columns be declared as a reusable collection through the attached Source property.
 * Setting the property calls OnColumnDefinitionsChanged, which rebuilds the Grid's own
 * ColumnDefinitions from the collection's items.
 */
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.Utility
{
    public class ColumnDefinitions : Collection<ColumnDefinition>
    {
        public static void SetSource(Grid element, ColumnDefinitions value)
        {
            element.SetValue(SourceProperty, value);
        }

        [AttachedPropertyBrowsableForChildren(IncludeDescendants = false)]
        [AttachedPropertyBrowsableForType(typeof(Grid))]
        public static ColumnDefinitions GetSource(Grid element)
        {
            return (ColumnDefinitions)element.GetValue(SourceProperty);
        }

        /// <summary>
        /// The callback runs only when the attached value changes, and the collection raises no
        /// change events, so items added after assignment do not reach the grid.
        /// </summary>
        public static readonly DependencyProperty SourceProperty =
            DependencyProperty.RegisterAttached("Source", typeof(ColumnDefinitions), typeof(ColumnDefinitions),
            new PropertyMetadata(null, OnColumnDefinitionsChanged));

        private static void OnColumnDefinitionsChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            // Elements that are not a Grid are ignored.
            if (d is Grid grid)
            {
                // Existing columns are removed first, so assigning null leaves the grid with no
                // columns.
                grid.ColumnDefinitions.Clear();

                ColumnDefinitions columnDefinitions = (ColumnDefinitions)e.NewValue;

                if (columnDefinitions == null)
                {
                    return;
                }

                foreach (ColumnDefinition columnDefinition in columnDefinitions)
                {
                    // A copy of each ColumnDefinition is added, so one collection can be shared
                    // between several grids.
                    grid.ColumnDefinitions.Add(new ColumnDefinition
                    {
                        Width = columnDefinition.Width,
                        MinWidth = columnDefinition.MinWidth,
                        MaxWidth = columnDefinition.MaxWidth,
                        SharedSizeGroup = columnDefinition.SharedSizeGroup
                    });
                }
            }
        }
    }
}
