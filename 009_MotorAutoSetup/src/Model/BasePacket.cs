using static MotorAutoSetup.Model.ObjectsConfig;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// Objectクラス (デバイスのオブジェクト値と設定内容の値を格納)
    /// </summary>
    public class Object
    {
        /// <summary>
        /// オブジェクトの数値
        /// </summary>
        public int Value { get; set; }

        /// <summary>
        /// オブジェクトを変換した値
        /// </summary>
        public string DisplayValue { get { return Config.ExchgDecType(Value); } }

        /// <summary>
        /// オブジェクト設定内容
        /// </summary>
        public ObjectsConfig Config { get; set; }
    }

    /// <summary>
    /// Objectsクラス(デバイスのオブジェクトリスト)
    /// </summary>
    public class Objects
    {
        /// <summary>
        /// インスタンスを作成する
        /// </summary>
        public Objects()
        {
            ObjectsDic = new System.Collections.Generic.Dictionary<int, Object>();
        }

        /// <summary>
        /// オブジェクトを保持する
        /// </summary>
        public System.Collections.Generic.Dictionary<int, Object> ObjectsDic { get; private set; } = null;

        /// <summary>
        /// オブジェクトを変換する
        /// </summary>
        internal void ObjectsToDic()
        {
        }
    }

    /// <summary>
    /// ObjectsConfigクラス (オブジェクトの設定クラス)
    /// </summary>
    public class ObjectsConfig
    {
        /// <summary>
        /// パラメータ固有情報取得値型
        /// </summary>
        public enum ValueTypes : byte { ENUM, INT };

        /// <summary>
        /// オブジェクトのメインナンバー取得
        /// </summary>
        public int ObjectMainNo { get; set; }

        /// <summary>
        /// オブジェクトのサブナンバー取得
        /// </summary>
        public int ObjectSubNo { get; set; }

        /// <summary>
        /// アソート取得
        /// </summary>
        public int Assort { get; set; }

        /// <summary>
        /// ナンバー取得
        /// </summary>
        public int No { get; set; }

        /// <summary>
        /// パラメータ固有情報取得値型取得
        /// </summary>
        public ValueTypes ParameterType { get; set; }

        /// <summary>
        /// 数値最大値取得
        /// </summary>
        public long NumericMax { get; set; }

        /// <summary>
        /// 数値最小値取得
        /// </summary>
        public long NumericMin { get; set; }

        /// <summary>
        /// 数値取得
        /// </summary>
        public int Value { get; set; }

        /// <summary>
        /// オブジェクトネーム
        /// </summary>
        public string ObjectName { get; set; }

        /// <summary>
        /// 単位
        /// </summary>
        public string Unit { get; set; }

        /// <summary>
        /// 値比較フラグ
        /// </summary>
        public bool ShouldCompare { get; set; }

        /// <summary>
        /// データ型
        /// </summary>
        public string Type { get; set; }

        /// <summary>
        /// 値を判定して処理分ける
        /// </summary>
        /// <param name="value">値</param>
        public string ExchgDecType(int value)
        {
            // Only BOOL and the U types change the value; any other type prints the int as it
            // stands.
            switch (this.Type)
            {
                case "BOOL":
                    // Any value other than zero is shown as 1.
                    if (value != 0)
                    {
                        value = 1;
                    }
                    break;
                // --- unsigned ---
                case "U8":
                    // The int widens to long, so a negative value can be mapped into the unsigned
                    // range.
                    return ToUValue(value, 8).ToString();
                case "U16":
                    return ToUValue(value, 16).ToString();
                case "U32":
                    return ToUValue(value, 32).ToString();
                default:
                    break;
            }
            return value.ToString();

        }
        /// <summary>
        /// 符号なし値への変換
        /// </summary>
        /// <param name="val">値</param>
        /// <param name="bitNum">ビット数</param>
        /// <returns></returns>
        private static long ToUValue(long val, int bitNum)
        {
            //プラス
            if (val > -1)
            {
                //値のチェック
                ChkValueSizeUn(val, ref bitNum);
                // A value that is zero or more is returned unchanged. ChkValueSizeUn does not
                // change the value, only the local bit width.
                return val;
            }

            //マイナス
            switch (bitNum)
            {
                // For negative values, the declared width widens when the value does not fit. For
                // example, -1 becomes 255, -300 becomes 65536 - 300 = 65236, and -70000 becomes
                // 4294967296 - 70000 = 4294897296.
                case 8://U8
                    if (val + 65535 < 0)//U32
                    {
                        return 4294967295 + val + 1;
                    }
                    else if (val + 255 < 0)//U16
                    {
                        return 65535 + val + 1;
                    }
                    else//U8
                    {
                        return 255 + val + 1;
                    }

                case 16://U16
                    if (val + 65535 < 0)//U32
                    {
                        return 4294967295 + val + 1;
                    }
                    else//U16
                    {
                        return 65535 + val + 1;
                    }
                case 32://U32

                    return 4294967295 + val + 1;

                // Any width other than 8, 16 or 32 is treated as signed and returns the value as
                // it is.
                default://I

                    return val;
            }
        }

        /// <summary>
        /// 値のチェック
        /// </summary>
        /// <param name="val">値</param>
        /// <param name="bitNum">ビット数</param>
        /// <returns></returns>
        private static void ChkValueSizeUn(long val, ref int bitNum)
        {
            // The width grows to 16 or 32 bits when the value is larger than the declared type
            // allows. A 32-bit value is never changed.
            switch (bitNum)
            {
                case 8://U8
                    if (val > 65535)//(2 ^ 16) - 1
                    {
                        bitNum = 32;//U32
                    }
                    else if (val > 255)//(2 ^ 8) - 1
                    {
                        bitNum = 16;//U16
                    }
                    break;

                case 16://U16
                    if (val > 65535)//(2 ^ 16) - 1
                    {
                        bitNum = 32;//U32
                    }
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// パラメータの選択項目取得
        /// </summary>
        public System.Collections.Generic.List<string> ParameterSelectionItems { get; set; } = new System.Collections.Generic.List<string>();

        /// <summary>
        /// パラメータの選択項目の値取得
        /// </summary>
        public System.Collections.Generic.List<int> ParameterSelectionItemsValue { get; set; } = new System.Collections.Generic.List<int>();

    }
}
