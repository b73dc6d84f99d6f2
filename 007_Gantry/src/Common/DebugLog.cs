/*
 * Builds a log line by prefixing the message with the current local time, given to six
 * fractional-second digits.
 */
using System;
using System.Text;

namespace Gantry.Common
{
    /// <summary>
    /// デバッグ用ログ処理クラス
    /// </summary>
    public static class DebugLog
    {
        /// <summary>
        /// ログ文字列印字メソッド
        /// </summary>
        /// <param name="msg">ログ文字列</param>
        public static void Print(string msg)
        {
            //現在時刻を取得
            DateTime dt = DateTime.Now;

            // The trailing space in the format string separates the timestamp from the message
            // appended next.
            string dateTimeString = dt.ToString("yyyy-MM-dd HH:mm:ss.ffffff ");

            StringBuilder logData = new StringBuilder();
            logData.Append(dateTimeString);
            logData.Append(msg);
        }
    }
}
