/*
 * Builds a menu item that copies the header and icon of a given MenuItem, runs the supplied
 * DelegateCommand when clicked, and carries an IsSelected flag exposed as a dependency property so
 * it can be bound or styled.
 */
using System.Windows.Controls;
using System.Windows;
using SolveRex.ViewModel;

namespace SolveRex.CustomControls
{
    public class CustomMenuItem : MenuItem
    {
        public static readonly DependencyProperty IsSelectedProperty = DependencyProperty.Register("IsSelected", typeof(bool), typeof(CustomMenuItem), new PropertyMetadata(null));

        public bool IsSelected
        {
            get { return (bool)GetValue(IsSelectedProperty); }
            set { SetValue(IsSelectedProperty, value); }
        }

        public CustomMenuItem(MenuItem menuItem, bool isSelected, DelegateCommand clickCommand)
        {
            Header = menuItem.Header;
            Icon = menuItem.Icon;
            Command = clickCommand;

            object p = menuItem;
            if (p != null)
            {
                // The command receives the source MenuItem, not this copy.
                CommandParameter = p;
            }

            IsSelected = isSelected;

            HorizontalContentAlignment = System.Windows.HorizontalAlignment.Left;
            VerticalContentAlignment = System.Windows.VerticalAlignment.Top;

        }
    }
}
