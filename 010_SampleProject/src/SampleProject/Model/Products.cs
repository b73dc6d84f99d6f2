/*
 * Holds the model number, serial number and nickname of one connected product, each set once
 * through the constructor. Assigning the model number also derives MaxAxisCount from its first
 * three characters.
 */
namespace SampleProject.Model
{
    /// <summary>
    /// 接続機器内のリストの中の個々のデバイス　選択デバイスの機能用
    /// コンボから選択して、接続リストの中のProductの操作が可能になる
    /// </summary>
    public class Products
    {
        private string productNo;


        /// <summary>
        /// 最大製品軸数
        /// </summary>
        public int MaxAxisCount { get; private set; } = -1;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="productNo">型式</param>
        /// <param name="serialNo">シリアル番号</param>
        /// <param name="nickName">ニックネーム</param>
        public Products(string productNo, string serialNo, string nickName)
        {
            ProductNo = productNo;
            SerialNo = serialNo;
            NickName = nickName;
        }


        /// <summary>
        /// 型式
        /// </summary>
        public string ProductNo
        {
            get { return productNo; }
            private set
            {
                productNo = value;

                //製品軸数取得
                if (productNo.Length < 3)
                {
                    MaxAxisCount = -1;
                    return;
                }
                // The prefix is compared in upper case, so "mrd" and "MRD" both give 3. "MPD" or
                // "MQD" gives 2, and any other prefix gives 1.
                switch (productNo.Substring(0, 3).ToUpper())
                {
                    //最大３軸のやつ
                    case "MRD":
                        MaxAxisCount = 3;
                        break;

                    //最大２軸のやつ
                    case "MPD":
                    case "MQD":
                        MaxAxisCount = 2;
                        break;

                    //上記以外の場合(１軸のやつ)
                    default:
                        MaxAxisCount = 1;
                        break;
                }
            }
        }

        /// <summary>
        /// シリアル番号
        /// </summary>
        public string SerialNo { get; private set; }

        /// <summary>
        /// ニックネーム
        /// </summary>
        public string NickName { get; private set; }
    }
}
