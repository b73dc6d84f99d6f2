/*
 * Chooses a WPF data template for a property grid item from its Parameter input type, looking the
 * template up by key through the container's resources.
 */
using System;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.UserControls.PropertyGrid2 {
    public class PropertyGridTemplateSelector : DataTemplateSelector {

        public override DataTemplate SelectTemplate(object item, DependencyObject container) {
            var frameworkElement = container as FrameworkElement; 
            // FindResource needs a FrameworkElement, so any other container is rejected.
            if (frameworkElement == null) {
                throw new ArgumentException("element is null");
            }

            // A null item or one that isn't a Parameter gives a null input type and falls through
            // to the throw below.
            switch ((item as Model.ParameterSettings.Parameter)?.InputType) {
                case Types.Enums.InputTypes.INT :
                case Types.Enums.InputTypes.DOUBLE :
                    // Integer and double inputs share one numeric template.
                    return frameworkElement.FindResource("NumericTemplate") as DataTemplate;
                case Types.Enums.InputTypes.ENUM :
                    return frameworkElement.FindResource("EnumTemplate") as DataTemplate;
                case Types.Enums.InputTypes.BOOL :
                    return frameworkElement.FindResource("BoolTemplate") as DataTemplate;
            }
            // Any other input type ends here.
            throw new ArgumentException("Parameter.InputTypeが不正");
        }
    }
}
