using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

namespace SampleProject.View
{
    /// <summary>
    /// <see cref="bool"/> とXAMLでの<see cref="Visibility"/>を相互変換するコンバータクラス
    /// </summary>
    /// <para> <see cref="bool"/> として使用できるのは以下のとおりです。 </para>
    /// <para> ・<see cref="bool"/>型プロパティ、フィールド値 </para>
    /// <para> ・nullを許容する<see cref="bool"/>型プロパティ、フィールド </para>
    public class MultiBooleanToVisibilityConverter : IMultiValueConverter
    {
        #region インスタンスメソッド

        /// <summary>
        /// モデルの値をビューに変換します
        /// </summary>
        /// <param name="values">値</param>
        /// <param name="targetType">変換後のビューの型</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>変換後のビューの値</returns>
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            // Any exception, such as a non-bool entry in values, ends in Hidden below.
            try
            {
                // A parameter that is not a string is treated like a missing one, so the flags are
                // combined with AND.
                string operation = parameter as string;

                //・指定条件がnull又は空文字または and の場合は AND演算として扱う.
                if (string.IsNullOrEmpty(operation) || (string.Compare(operation, "and", true) == 0))
                {
                    // Starting from true means an empty values array gives Visible.
                    bool b = true;

                    // The foreach casts each entry to bool, so a null or non-bool value throws and
                    // hides the element.
                    foreach (bool bValue in values)
                    {
                        b &= bValue;
                    }

                    return (b) ? Visibility.Visible : Visibility.Hidden;
                }
                //・指定条件がor場合はOR演算として扱う.
                else if (string.Compare(operation, "or", true) == 0)
                {
                    // Starting from false means an empty values array gives Hidden; for example
                    // true, false gives Visible.
                    bool b = false;

                    foreach (bool bValue in values)
                    {
                        b |= bValue;
                    }

                    return (b) ? Visibility.Visible : Visibility.Hidden;
                }

                //・指定条件が有効な条件でないので、非表示扱いとする.
                return Visibility.Hidden;
            }
            catch (System.Exception)
            {
                // Collapsed is never returned, so a hidden element always keeps its layout space.
                return Visibility.Hidden;
            }
        }

        /// <summary>
        /// ビューの値をモデルに変換します
        /// </summary>
        /// <param name="value">値</param>
        /// <param name="targetTypes">変換後のモデルの型</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>変換後のモデルの値</returns>
        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            // One-way only: visibility is never split back into flags.
            return null;
        }

        #endregion
    }
}
