/*
 * Produces the parameter display code text for a data grid cell. The bound value is the whole row
 * item, and its first non-null parameter decides whether the row's display code or a dash is
 * shown. A wrong value type or a row with no usable parameter makes the cell show null.
 */
using System;
using System.Globalization;
using System.Linq;
using System.Windows.Data;
using SampleProject.Model.ParameterSettings;
using SampleProject.ViewModel.ParameterSettings;

namespace SampleProject.View
{
    /// <summary>
    /// パラメータ表示コードを本体と同じフォーマットに変換するコンバータクラス
    /// </summary>
    public class ParameterDisplayCodeTextValueConverter : IValueConverter
    {
        /// <summary>
        /// モデルの値をビューに変換します
        /// </summary>
        /// <param name="value">値</param>
        /// <param name="targetType">変換後のビューの型</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>変換後のビューの値</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            try
            {
                // The binding must pass the row object itself, not one of its properties, because
                // any other type fails this cast and ends in the catch.
                var item = (EtherCATObjectDataGridRowItem) value;
                // Despite the variable name, this takes the first non-null entry. If Parameters is
                // empty or holds only nulls, the result is null, the next line throws and the
                // catch returns null.
                var lastParameter = item.Parameters.Where(x => (x != null)).FirstOrDefault();
                // Only USER parameters show their display code, and every other parameter type
                // shows "-".
                if (lastParameter.ParameterType == ParameterType.USER)
                {
                    return item.ParameterDisplayCode;
                }
                else
                {
                    return "-";
                }
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// ビューの値をモデルに変換します
        /// </summary>
        /// <param name="value">値</param>
        /// <param name="targetType">変換後のモデルの型</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>変換後のモデルの値</returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }
    }
}
