/*
 * Value converter that looks up the binding's converter parameter as a key in a bound Dictionary
 * and returns the matching value. The key and value types are known only at run time, so it reads
 * them by reflection, converts the parameter to the key type and calls TryGetValue through
 * MethodInfo. Problems come back as fixed text strings instead of exceptions, and ConvertBack
 * always returns null.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;
using System.Windows.Data;

namespace SampleProject.View.Converters
{
    /// <summary>XAMLでディクショナリのValuesに直接アクセスするヘルパークラス</summary>
    public class DictionaryValueConverter : IValueConverter
    {
        /// <summary>1Way</summary>
        public object Convert(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // 親が有効でない時及びKey情報がない時はNullを返す
            if ((null == value) || (null == parameter))
            {
                return null;
            }

            // 型情報を取得
            Type valueType = value.GetType();
            //Dictionary型でない時終了
            if (!valueType.IsGenericType || (valueType.GetGenericTypeDefinition() != typeof(Dictionary<,>)))
            {
                // Only an instance of Dictionary<TKey,TValue> itself passes this check; a subclass
                // or another dictionary type gets this text.
                return "Not Dictionary";
            }

            //Dictionaryのキー値の型を取得
            Type keyType = valueType.GetGenericArguments()[0];
            //Dictionaryのバリューの型を取得
            Type valType = valueType.GetGenericArguments()[1];

            // ChangeType turns, for example, the XAML string "3" into the int 3 for a
            // Dictionary<int,string>. Invoke writes the out value back into TryParam[1]. A
            // parameter that cannot be converted throws and ends in the catch.
            try
            {
                //TryGetValueメソッドの情報を取得
                MethodInfo mi = valueType.GetMethod("TryGetValue");

                // TryGetValueメソッドの引数を用意する。
                // TryGetValue(Key, out value) => [Key, value == null] => [Key, value] 
                //							   ==> object[] TryParam = { Key, null }
                //												=> TryParam[0] = Key;
                //												=> TryParam[1] が valueに設定される
                object[] TryParam = { null, null };
                // Dictionaryのキーの型に設定
                TryParam[0] = System.Convert.ChangeType(parameter, keyType);

                // Dictionaryを引数として、TryGetValueを実行、結果が真の時はValueが戻ってくる
                // 真の時はvalueにパラメータ１の値がセットされる
                return (true == (bool)mi.Invoke(value, TryParam)) ? TryParam[1] : "Key is not found"; ;
            }
            catch
            {
                return "Convert Error";
            }
        }

        /// <summary>2Way</summary>
        public object ConvertBack(object value, Type targetType, object parameter, CultureInfo culture)
        {
            // Edits made through the binding never reach the dictionary.
            return null;
        }
    }
}
