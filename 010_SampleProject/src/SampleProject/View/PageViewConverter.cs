/*
 * WPF value converter that turns a page or dialog view model into its view. The view type name is
 * the view model's class name with any trailing "Vm" removed. It is looked up first in the
 * namespace with ".ViewModel" replaced by ".View", then by simple name among the assembly's
 * constructible FrameworkElement types. ConvertBack returns the view's DataContext.
 */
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
        /// <summary>
        /// Built once, lazily, on first use. It keeps only non-abstract FrameworkElement types with
        /// a public parameterless constructor, as Activator.CreateInstance needs one. When simple
        /// names repeat, the first type from GetTypes is kept.
        /// </summary>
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
            // A view of the view model's own folder first: two folders hold views of one name
            var viewType = typeof(PageViewConverter).Assembly.GetType(value.GetType().Namespace?.Replace(".ViewModel", ".View") + "." + name);
            // Example: SampleProject.ViewModel.A7PostAutoTuning.BasicPageVm is first looked up as
            // SampleProject.View.A7PostAutoTuning.BasicPage. If that type does not exist, any type
            // named BasicPage is used.
            if (viewType == null && !viewTypes.Value.TryGetValue(name, out viewType))
            {
                // An unmatched view model yields null rather than an exception.
                return null;
            }

            // Each conversion creates a new view instance.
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
