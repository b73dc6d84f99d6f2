/*
 * Sends the tuning software's authentication request. The data section is three zero bytes
 * (encryption kind, key index, data format) followed by the caller's already-encoded request
 * bytes, so its length varies with that data. From the reply, byte 3 is read as the security
 * extended error code and byte 4 as the error result.
 */
using System;
using System.Linq;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// 調整支援ソフト認証要求A7コマンドクラス
    /// </summary>
    public class ComAuthReq : A7CommandBase
    {
        /// <summary>
        /// Length of the fixed prefix that goes before the request data.
        /// </summary>
        public int ConnectKindSize { get; private set; } = 3;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="authenticationRequestData">認証要求データ</param>
        public ComAuthReq(byte[] authenticationRequestData) : base(0xFF, 0x02, 0x29, 0x00, 0x00)
        {
            AuthenticationRequestData = authenticationRequestData;
        }

        /// <summary>
        /// 認証要求データ
        /// </summary>
        public byte[] AuthenticationRequestData { get; private set; }

        /// <summary>
        /// セキュリティ拡張エラーコードプロパティ
        /// </summary>
        public SecurityExtendedErrorCode SecurityExtendedErrorCode { get; private set; }

        /// <summary>
        /// データ部の取得
        /// </summary>
        /// <returns>byte[]</returns>
        public override byte[] GetDataSection()
        {
            // 認証要求データはエンコード済のデータを送信する。
            // アンプで調整ソフト認証処理を行っているため、サイズ固定ではなく可変とする。

            byte[] connectKind = new byte[ConnectKindSize];
            connectKind[0] = Convert.ToByte(0); // 暗号化種類
            connectKind[1] = Convert.ToByte(0); // 鍵インデックス
            connectKind[2] = Convert.ToByte(0); // データ形式

            // Example: 5 bytes of request data give an 8-byte section. Concat throws if
            // AuthenticationRequestData is null.
            return connectKind.Concat(AuthenticationRequestData).ToArray();
        }

        /// <summary>
        ///  応答データからデータ部の設定
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>bool</returns>
        public override bool SetDataSection(byte[] data)
        {
            // データ部
            SecurityExtendedErrorCode = (SecurityExtendedErrorCode)data[3];
            // Only bytes 3 and 4 are read, so the reply must be at least 5 bytes long.
            ErrorResultCode = data[4];

            return true;
        }
    }
}
