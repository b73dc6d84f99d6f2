/*
 * Chooses a cell DataTemplate from resources by the row item's value type. SelectTemplate first
 * climbs the visual tree with GetDataGrid and returns NullTemplate when the container is not
 * inside a DataGrid. Otherwise it maps ParameterItem INT to NumericTemplate and ENUM to
 * EnumTemplate. Every other case gets NullTemplate, including an item that is not a ParameterItem.
 */
using BlockEditor2.Model;
using BlockEditor2.ViewModel;
using BlockEditor2.ViewModel.Dialogs;
using BlockEditor2.ViewModel.Pages;
using SolveRex.ViewModel;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace BlockEditor2.UserControll.PropertyDataGrid {
    /// <summary>
    /// DataGridTemplateSetectコントロール
    /// </summary>
    public class PropertyDataGridTemplateSelector : DataTemplateSelector {
        #region DataTemplateSelector
        /// <summary>
        /// テンプレート選択
        /// </summary>
        /// <param name="item"></param>
        /// <param name="container"></param>
        /// <returns></returns>
        public override DataTemplate SelectTemplate(object item, DependencyObject container) {

            // FindResource needs a FrameworkElement, so any other container, including null, is
            // rejected with ArgumentException.
            FrameworkElement element = container as FrameworkElement;
            if (element == null) {
                throw new ArgumentException("element is null");
            }
            var dataGrid = GetDataGrid(container);
            if (dataGrid == null) {
                return element.FindResource("NullTemplate") as DataTemplate;
            }
            // A non-ParameterItem yields a null ValueType, which matches no case and falls through
            // to NullTemplate.
            switch ((item as ParameterItem)?.ValueType) {
                case ParametersConfig.ValueTypes.INT:
                    return element.FindResource("NumericTemplate") as DataTemplate;
                case ParametersConfig.ValueTypes.ENUM:
                    return element.FindResource("EnumTemplate") as DataTemplate;
                default:
                    break;
            }
            return element.FindResource("NullTemplate") as DataTemplate;
        }

        /// <summary>
        /// 上位階層からDataGridを取得
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        private DataGrid GetDataGrid(DependencyObject obj) {
            // The container itself is tested first, so a DataGrid passed in is returned directly;
            // null comes back once the root has been passed.
            while (obj != null) {
                var grid = obj as DataGrid;
                if (grid != null) {
                    return grid;
                }
                obj = VisualTreeHelper.GetParent(obj);
            }
            return null;
        }
        #endregion
    }
}
