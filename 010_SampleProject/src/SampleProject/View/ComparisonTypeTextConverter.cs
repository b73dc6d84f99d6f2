/*
 * Turns a comparison-type enum value bound from the view model into the text shown for the
 * comparison column, reading that text from the project's resource strings. Convert gives each of
 * the seven listed enum members its own resource entry. It returns null when the value is null,
 * outside those members or of another type. ConvertBack returns null, so no value is written back
 * to the source.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.ViewModel;

namespace SampleProject.View
{
    /// <summary>
    /// 比較タイプにより表示設定を切り替えるコンバータクラス
    /// </summary>
    public class ComparisonTypeTextConverter : IValueConverter
    {
        /// <summary>
        /// モデルの値をビューに変換します
        /// </summary>
        /// <param name="value">値</param>
        /// <param name="targetType">ターゲットタイプ</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>ビューでの表示値</returns>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // The try makes a value of another type, such as a string, give null instead of
            // raising an exception during binding.
            try
            {
                // A null value is answered here before the unboxing cast, which would throw on
                // null.
                if (value == null)
                {
                    return null;
                }

                // 設定ツールの現在の比較タイプによって比較列の表示を切り替える
                var comparisonType = (ViewModel.SettingCommon.ComparisonType)value;
                // Each filtered member has its own resource entry, separate from its non-filtered
                // counterpart, so the column text tells the two apart.
                switch (comparisonType)
                {
                    case ViewModel.SettingCommon.ComparisonType.None:
                        return Resources.None;
                    case ViewModel.SettingCommon.ComparisonType.DiffOtherColumnParameter:
                        return Resources.DisplayDiffOtherColumnParameter;
                    case ViewModel.SettingCommon.ComparisonType.DiffOtherColumnParameterWithFilter:
                        return Resources.DisplayAndFilterDiffOtherColumnParameter;
                    case ViewModel.SettingCommon.ComparisonType.DiffFactoryDefaultValue:
                        return Resources.DisplayDiffFactoryDefaultValue;
                    case ViewModel.SettingCommon.ComparisonType.DiffFactoryDefaultValueWithFilter:
                        return Resources.DisplayAndFilterDiffFactoryDefaultValue;
                    case ViewModel.SettingCommon.ComparisonType.DiffFactoryDefaultValueOfTypicalModel:
                        return Resources.DisplayDiffFactoryDefaultValueOfTypicalModel;
                    case ViewModel.SettingCommon.ComparisonType.DiffFactoryDefaultValueWithFilterOfTypicalModel:
                        return Resources.DisplayAndFilterDiffFactoryDefaultValueOfTypicalModel;
                    // A number cast into the enum that matches none of the listed members lands
                    // here, and the column shows no text.
                    default:
                        return null;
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
        /// <param name="targetType">ターゲットタイプ</param>
        /// <param name="parameter">パラメータ</param>
        /// <param name="culture">カルチャ情報</param>
        /// <returns>モデルでの指定値</returns>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            return null;
        }
    }
}
