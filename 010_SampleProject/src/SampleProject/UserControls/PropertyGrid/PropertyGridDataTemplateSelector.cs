/*
 * Chooses the DataTemplate for a property-grid row from its DataType. It looks up fixed resource
 * keys through the container, so templates defined in surrounding XAML resources are found, and
 * anything unrecognised gets the string template.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.UserControls.PropertyGrid
{
    public class PropertyGridDataTemplateSelector : DataTemplateSelector
    {
        public override DataTemplate SelectTemplate(object item, DependencyObject container)
        {
            FrameworkElement element = container as FrameworkElement;

            // Resource lookup needs a FrameworkElement, so any other container fails with an
            // exception instead of returning null.
            if (element == null)
            {
                throw new ArgumentException("element is null");
            }

            // A null or non-item value yields a null DataType, matches no case and falls through
            // to the string template. FindResource throws if a key is not reachable from the
            // container.
            switch ((item as PropertyGridItemBase)?.DataType)
            {
                case PropertyGridItemBase.DataTypes.Button:
                    return element.FindResource("ButtonTemplate") as DataTemplate;
                case PropertyGridItemBase.DataTypes.String:
                    return element.FindResource("StringTemplate") as DataTemplate;
                case PropertyGridItemBase.DataTypes.Menu:
                    return element.FindResource("MenuTemplate") as DataTemplate;
                case PropertyGridItemBase.DataTypes.Numeric:
                    return element.FindResource("NumericTemplate") as DataTemplate;
                case PropertyGridItemBase.DataTypes.Enum:
                    return element.FindResource("EnumTemplate") as DataTemplate;
                case PropertyGridItemBase.DataTypes.Bool:
                    return element.FindResource("BoolTemplate") as DataTemplate;
            }
            return element.FindResource("StringTemplate") as DataTemplate;
        }
    }
}
