/*
 * Describes one object entry and formats it for display. DisplayName builds a hexadecimal index
 * label, DisplayUnit puts the unit in brackets, and ExchgDecType turns a stored int into text
 * according to Type. For the unsigned types, ToUValue turns a negative int into the matching
 * wrapped unsigned value.
 */
using System;
using System.Collections.Generic;


namespace Gantry.Model
{
    public class ObjectsConfig
    {
        public ObjectsConfig() { }
        public enum ValueTypes : byte
        {
            ENUM = 0, INT = 1
        }

        public int ObjectMainNo { get; set; }
        public int ObjectSubNo { get; set; }
        public int Assort { get; set; }
        public int No { get; set; }
        public ValueTypes ParameterType { get; set; }
        public long NumericMax { get; set; }
        public long NumericMin { get; set; }
        public int Value { get; set; }
        public string ObjectName { get; set; }

        public List<string> ParameterSelectionItems { get; set; } = new List<string>();
        public List<int> ParameterSelectionItemsValue { get; set; } = new List<int>();
        public string Unit { get; set; }
        public bool ShouldCompare { get; set; }
        public string Type { get; set; }

        public string DisplayName
        {
            get
            {
                string mainIndex;    //Index         OD Addrの0x****の示す箇所
                string subIndex;     //Sub-Index     OD Addrの0x**の示す箇所
                string data;

                //インデックスとサブインデックスの文字列をつくる
                mainIndex = string.Format("{0:X04}h", ObjectMainNo);
                subIndex = string.Format("{0:X02}h", ObjectSubNo);

                data = string.IsNullOrEmpty(ObjectName) ? "For manufacturer's use" : ObjectName;
                // With ObjectMainNo 4096, ObjectSubNo 1 and no name, this gives "1000h-01h For
                // manufacturer's use".
                return mainIndex + "-" + subIndex + " " + data;
            }
        }

        public string DisplayUnit
        {
            get
            {
                // A null or empty Unit gives an empty string rather than "[]".
                if (string.IsNullOrEmpty(Unit)) { return string.Empty; }
                return "[" + Unit + "]";
            }
        }

        /// <summary>
        /// Convert value of this parameter to understand easily.
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public string ExchgDecType(int value)
        {
            // Type is matched exactly and case-sensitively; a null or unknown Type falls through
            // to plain signed decimal.
            switch (Type)
            {
                case "BOOL":
                    // Any non-zero value prints as 1.
                    return (value == 0) ? "0" : "1";
                case "U8":
                    return ToUValue(value, 8).ToString();
                case "U16":
                    return ToUValue(value, 16).ToString();
                case "U32":
                    return ToUValue(value, 32).ToString();
                default:
                    return value.ToString();
            }
        }

        private static long ToUValue(long val, int bitNum)
        {
            // Non-negative values are returned unchanged.
            if (val > -1) //正の価であるか
            {
                ChkValueSizeUn(val, ref bitNum);
                return val;
            }

            // A negative value wraps into the smallest range that fits, even past the nominal
            // width. For 8 bits, -1 becomes 255 + (-1) + 1 = 255, and -300 becomes 65535 - 300 + 1
            // = 65236. Anything below -65535 wraps as 32-bit, for example -70000 becomes
            // 4294897296.
            switch (bitNum)
            {
                case 8:
                    if (val + 65535 < 0) { return 4294967295 + val + 1; }
                    else if (val + 255 < 0) { return 65535 + val + 1; }
                    else { return 255 + val + 1; }
                case 16:
                    if (val + 65535 < 0) { return 4294967295 + val + 1; }
                    else { return 65535 + val + 1; }
                case 32:
                    // For example, -1 becomes 4294967295.
                    return 4294967295 + val + 1;
                default:
                    // Other widths leave negative values as they are.
                    return val;
            }

        }
        /// <summary>
        /// Raises bitNum to 16 or 32 when a non-negative value is beyond the 8-bit or 16-bit range;
        /// for example, 300 with 8 bits gives 16. Other widths are left alone.
        /// </summary>
        private static void ChkValueSizeUn(long val, ref int bitNum)
        {
            switch (bitNum)
            {
                case 8:
                    if (val > 65535)
                    {
                        bitNum = 32;
                    }
                    else if (val > 255)
                    {
                        bitNum = 16;
                    }
                    break;
                case 16:
                    if (val > 65535)
                    {
                        bitNum = 32;
                    }
                    break;
                default:
                    return;
            }

        }

    }
}
