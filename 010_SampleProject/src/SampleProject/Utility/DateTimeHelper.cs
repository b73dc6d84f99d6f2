/*
 * Converts between DateTime and a ulong nanosecond count measured from the fixed
 * EthercatDCTimeBase instant. It also formats a DateTime for display, with the fractional-second
 * precision chosen by TimeUnitFormats and the pattern chosen by the default thread culture's LCID.
 */
using System;
using System.Globalization;
using SampleProject.Model.Language;
using SampleProject.ViewModel.Alarm;

namespace SampleProject.Utility
{
    /// <summary>
    /// 日付/時間 Utilityクラス
    /// </summary>
    public static class DateTimeHelper
    {
        /// <summary>A7時時刻基準定義</summary>
        private static readonly DateTime EthercatDCTimeBase = new DateTime(2000, 1, 1, 0, 0, 0, DateTimeKind.Unspecified);

        /// <summary>
        /// DateTimeから取得した時刻情報をA7形式に変換
        /// </summary>
        /// <param name="dateTime">DateTime</param>
        public static ulong ConvertDateTimeToTimeStampA7Format(this DateTime dateTime)
        {
            // Milliseconds since the base times 10^6 gives nanoseconds: 1.5 ms after the base
            // becomes 1,500,000. TotalMilliseconds is a double, so very large spans lose low
            // digits.
            return (ulong)((dateTime - EthercatDCTimeBase).TotalMilliseconds * Math.Pow(10, 6));
        }

        /// <summary>
        /// A7形式タイプスタンプをDateTimeへ変換
        /// </summary>
        /// <param name="timeStamp">A7フォーマットタイムスタンプ</param>
        /// <returns>DateTime</returns>
        public static DateTime ConvertTimeStampA7FormatToDateTime(ulong timeStamp)
        {
            // ns => 100ns Scale
            var sec10nsec = (long)(timeStamp / (ulong)Math.Pow(10, 2));
            // The division by 100 turns nanoseconds into 100 ns DateTime ticks and drops any
            // remainder: 1,500,000 becomes 15,000 ticks, which is 1.5 ms after the base.
            return new DateTime(sec10nsec + EthercatDCTimeBase.Ticks);
        }

        /// <summary>
        /// 日時フォーマットの取得
        /// </summary>
        /// <param name="dt"></param>
        /// <param name="timeUnit"></param>
        /// <returns></returns>
        public static string GetDateTimeFormat(DateTime dt, TimeUnitFormats timeUnit)
        {
            var msec = string.Empty;

            // Any unit not listed leaves the suffix empty, so seconds are shown without a
            // fraction.
            switch (timeUnit)
            {
                case TimeUnitFormats.NS:
                    // DateTime resolves only to 100 ns, so seven fraction digits plus a literal
                    // "00" make a nine-digit nanosecond field.
                    msec = ".fffffff'00'";
                    break;
                case TimeUnitFormats.US:
                    msec = ".ffffff";
                    break;
                case TimeUnitFormats.MS:
                    msec = ".fff";
                    break;
            }

            // The LCID of DefaultThreadCurrentCulture selects the layout; any LCID not listed
            // falls through to the default pattern.
            switch ((LCIDTypes)Enum.ToObject(typeof(LCIDTypes), CultureInfo.DefaultThreadCurrentCulture.LCID))
            {
                case LCIDTypes.En_US:
                    // The culture is passed here and for Korean so that "tt" prints that culture's
                    // AM/PM designator; the Chinese and default patterns format with the current
                    // thread culture.
                    return dt.ToString("M/d/yyyy h:mm:ss" + msec + " tt", CultureInfo.DefaultThreadCurrentCulture);
                case LCIDTypes.Zh_TW:
                case LCIDTypes.Zh_CN:
                case LCIDTypes.Zh_HK:
                case LCIDTypes.Zh_SG:
                case LCIDTypes.Zh_MO:
                    return dt.ToString("yyyy/M/d H:mm:ss" + msec);
                case LCIDTypes.Ko_KR:
                    return dt.ToString("yyyy-MM-dd tt h:mm:ss" + msec, CultureInfo.DefaultThreadCurrentCulture);
                case LCIDTypes.Ja_JP:
                default:
                    return dt.ToString("yyyy/MM/dd H:mm:ss" + msec);
            }
        }
    }
}
