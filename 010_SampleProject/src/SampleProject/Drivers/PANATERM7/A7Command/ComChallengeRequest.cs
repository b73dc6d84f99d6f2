/*
 * Builds the request for command pair 0xFF 0x01 as three zero bytes and parses the reply into a
 * 16-byte challenge plus two status bytes. ConnectKindSize has two roles. It sets the request
 * length in GetDataSection, and it is the number of leading reply bytes that SetDataSection skips
 * before the challenge, so changing it moves both.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using SampleProject.Drivers.WELVAREX7.A7Command;
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// チャレンジレスポンス要求を行うコマンド (0xFF 0x01) を生成する。
    /// </summary>
    public class ComChallengeRequest : A7CommandBase
    {
        /// <summary>
        /// チャレンジレスポンス要求を行うコマンドを初期化する。
        /// </summary>
        public ComChallengeRequest()
            : base(0xFF, 0x01, 0x09)
        {
        }

        /// <summary>
        /// チャレンジレスポンス要求のデータサイズを取得または設定する。
        /// </summary>
        public int ConnectKindSize
        {
            get;
            private set;
        } = 3;

        /// <summary>
        /// チャレンジレスポンスデータのデータサイズを取得または設定する。
        /// </summary>
        public int ChallengeResponseDataSize
        {
            get;
            private set;
        } = 16;

        /// <summary>
        /// チャレンジレスポンスデータを取得する。
        /// </summary>
        public byte[] ChallengeResponse
        {
            get;
            private set;
        }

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
            // The array length comes from ConnectKindSize, but three indexes are written by hand,
            // so the property must stay at least 3.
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
            byte[] challengeResponseTemp = new byte[this.ChallengeResponseDataSize];
            // The reply needs at least 21 bytes: 3 are skipped, 16 challenge bytes sit at indexes
            // 3 to 18, the extended error is at 19 and the result code is at 20.
            Array.Copy(data, this.ConnectKindSize, challengeResponseTemp, 0, this.ChallengeResponseDataSize);
            this.ChallengeResponse = challengeResponseTemp;
            this.SecurityExtendedErrorCode = (Enums.SecurityExtendedErrorCode)data[this.ConnectKindSize + this.ChallengeResponseDataSize];
            this.ErrorResultCode = data[this.ConnectKindSize + this.ChallengeResponseDataSize + 1];
            // Success is reported whenever the copies and reads complete; a reply shorter than 21
            // bytes ends in an exception, not false.
            return true;
        }
    }
}
