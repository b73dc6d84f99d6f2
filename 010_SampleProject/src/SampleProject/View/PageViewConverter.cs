using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Windows;
using System.Windows.Data;

namespace SampleProject.View
{
    /// <summary>
    /// ページ・ダイアログのViewModelから、その画面（名前から Vm を除いたViewのクラス）を作り、DataContext にViewModelを入れる
    /// </summary>
    public class PageViewConverter : IValueConverter
    {
        private static readonly Lazy<Dictionary<string, Type>> viewTypes = new Lazy<Dictionary<string, Type>>(() =>
            typeof(PageViewConverter).Assembly.GetTypes()
                .Where(t => typeof(FrameworkElement).IsAssignableFrom(t) && !t.IsAbstract && t.GetConstructor(Type.EmptyTypes) != null)
                .GroupBy(t => t.Name)
                .ToDictionary(g => g.Key, g => g.First()));

        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            if (value == null)
            {
                return null;
            }

            var name = value.GetType().Name;
            name = name.EndsWith("Vm") ? name.Substring(0, name.Length - 2) : name;
            if (!viewTypes.Value.TryGetValue(name, out var viewType))
            {
                return null;
            }

            var view = (FrameworkElement)Activator.CreateInstance(viewType);
            view.DataContext = value;
            return view;
        }

        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return (value as FrameworkElement)?.DataContext;
        }
    }
}
