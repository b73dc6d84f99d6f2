/*
 * Binding converter that turns a TreeViewItem into its nesting depth through GetDepth, with 0 for
 * top-level items. Any other input is logged as abnormal and converted to null, and converting
 * back yields null.
 */
using SampleProject.Model.Logs;
using System;
using System.Globalization;
using System.Windows.Controls;
using System.Windows.Data;

namespace SampleProject.UserControls.PropertyGrid
{
   /// <summary>
   /// TreeViewItemのネストレベル情報コンバーター
   /// </summary>
   public class TreeLevelConverter : IValueConverter
   {
      #region public method
      public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
      {
         if (value is TreeViewItem == false)
         {
            P7Log.Print(P7LogTypes.Abnormal
                       , "TreeLevelConverter Convert:TreeViewItem以外のvalueが来ることは想定されていない。"
                       , 1);
            return null;
         }
         // 自分自身のレベルを返す。
         return ((TreeViewItem)value).GetDepth();
      }
      public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
      {
         // 使用しない。
         return null;
      }
      #endregion
   }
}
