/*
 * Sends command pair 0xFE 0x00 with three zero bytes and reads back an extended security error and
 * a result code. As in the challenge request, ConnectKindSize sets both the request length and the
 * number of reply bytes skipped before the status.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using SampleProject.Drivers.WELVAREX7.A7Command;
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// 認証ON要求を行うコマンド (0xFE 0x00) を生成する。
    /// </summary>
    public class ComUnauthReq : A7CommandBase
    {
        /// <summary>
        /// 認証ON要求を行うコマンドを初期化する。
        /// </summary>
        public ComUnauthReq()
            : base(0xFE, 0x00, 0x09)
        {
        }

        /// <summary>
        /// 認証ON要求のデータサイズを取得または設定する。
        /// </summary>
        public int ConnectKindSize
        {
            get;
            private set;
        } = 3;

        /// <summary>
        /// セキュリティ機能拡張エラー応答データを取得する。
        /// </summary>
        public Enums.SecurityExtendedErrorCode SecurityExtendedErrorCode
        {
            get;
            private set;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータを取得する。
        /// </summary>
        /// <returns>データ書き込みセクションのバイトデータ</returns>
        public override byte[] GetDataSection()
        {
            // Three indexes are written by hand, so ConnectKindSize must stay at least 3.
            byte[] data = new byte[this.ConnectKindSize];
            data[0] = Convert.ToByte(0x00);
            data[1] = Convert.ToByte(0x00);
            data[2] = Convert.ToByte(0x00);

            return data;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータから値を取得する。
        /// </summary>
        /// <param name="data">データ書き込みセクションのバイトデータ</param>
        /// <returns>書き込み処理の成否</returns>
        public override bool SetDataSection(byte[] data)
        {
            // With ConnectKindSize 3, the extended error is byte 3 and the result code byte 4, so
            // the reply needs at least five bytes. Success is reported whenever those reads
            // complete.
            this.SecurityExtendedErrorCode = (Enums.SecurityExtendedErrorCode)data[this.ConnectKindSize];
            this.ErrorResultCode = data[this.ConnectKindSize + 1];
            return true;
        }
    }
}
