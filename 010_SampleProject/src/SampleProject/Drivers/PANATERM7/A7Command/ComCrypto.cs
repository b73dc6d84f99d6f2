/*
 * Wraps another command so that it travels encrypted inside command pair 0xFF 0x00. GetDataSection
 * serialises the inner command and keeps the plain bytes in the inner command's SendAllData. It
 * then encrypts them through EncryptDllClass and sets this command's size fields from the cipher
 * length. SetDataSection reverses the path: it takes the status bytes from the reply's tail and
 * decrypts the middle. It stores the plain reply in the inner command's RecieveAllData, strips the
 * inner header and hands the rest to the inner command's own SetDataSection.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using System.Linq;
    using EncryptionLib;
    using SampleProject.Drivers.WELVAREX7.A7Command;
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// 暗号化コマンド (0xFF 0x00) を生成する。
    /// </summary>
    public class ComCrypto : A7CommandBase
    {
        /// <summary>
        /// チャレンジレスポンス要求のデータサイズを設定する。
        /// </summary>
        private const ushort ExtendedParameterSize = 2;

        /// <summary>
        /// 拡張エラーの応答データサイズ。
        /// </summary>
        private const ushort ErrorDataSize = 2;

        /// <summary>
        /// 暗号化するコマンド
        /// </summary>
        private readonly CommandBase commandToCrypt;

        /// <summary>
        /// 暗号化等で使用するDLLクラス。
        /// </summary>
        private readonly EncryptDllClass encryptDllClass;

        /// <summary>
        /// 暗号化処理を行うコマンドを初期化する。
        /// </summary>
        /// <param name="command">暗号化するコマンド</param>
        /// <param name="dllClass">暗号化を行うクラス</param>
        public ComCrypto(CommandBase command, EncryptDllClass dllClass)
            : base(0xFF, 0x00, 0x00)
        {
            this.commandToCrypt = command;
            this.encryptDllClass = dllClass;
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
            // 暗号化処理を行うコマンドに書き込みデータがあれば取得する
            var sendData = this.commandToCrypt.GetDataSection();

            // 暗号化処理を行うコマンドのコマンドデータを取得する
            var base_data = this.commandToCrypt.CreateCommandbuffer();

            if (base_data == null)
            {
                // A null command buffer leaves nothing to encrypt, so null is passed on instead of
                // a body.
                return null;
            }

            // 暗号化対象コマンドのバイトデータ作成
            if (sendData != null)
            {
                base_data = base_data.Concat(sendData).ToArray();
            }

            // 送信データ
            this.commandToCrypt.SendAllData = new byte[base_data.Length];

            for (int i = 0; i < base_data.Length; i++)
            {
                this.commandToCrypt.SendAllData[i] = base_data[i];
            }

            // 暗号化形式の取得(暗号化を行うコマンドのイベントで実施)
            byte[] encrypt_data = null;
            // Any nonzero return from the library counts as failure and yields null; encrypt_data
            // is read only after a zero return.
            if (this.encryptDllClass.CRYPT_EncryptionCmdCrypt(ref base_data, ref encrypt_data) != 0)
            {
                return null;
            }

            int szBody = 8 + encrypt_data.Length;
            // A body over 255 bytes does not fit the one-byte size, so ParameterSize gets the 0xFF
            // marker and the real length goes into SendSizeLow and SendSizeHigh. For example, 300
            // cipher bytes give szBody 308 (0x134), so low is 0x34 and high is 0x01. With 40
            // cipher bytes, ParameterSize is simply 48.
            if (szBody > 0xFF)
            {
                var lenBytes = BitConverter.GetBytes(szBody);
                ParameterSize = 0xFF;
                SendSizeLow = lenBytes[0];
                SendSizeHigh = lenBytes[1];
            }
            else
            {
                ParameterSize = (ushort)szBody;
            }

            // The two leading zero bytes have the same width as the ExtendedParameterSize bytes
            // that SetDataSection skips at the front of the reply.
            return new[] { Convert.ToByte(0x00), Convert.ToByte(0x00) }.Concat(encrypt_data).ToArray();
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータから値を取得する。
        /// </summary>
        /// <param name="data">データ書き込みセクションのバイトデータ</param>
        /// <returns>書き込み処理の成否</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Status sits in the last two bytes. In a 50-byte reply the extended error is at 48
            // and the result code at 49, and the ciphertext is the 46 bytes at indexes 2 to 47.
            this.SecurityExtendedErrorCode = (Enums.SecurityExtendedErrorCode)data[data.Length - ErrorDataSize];
            this.ErrorResultCode = data[(data.Length - ErrorDataSize) + 1];

            var data_tmp = new byte[data.Length - ExtendedParameterSize - ErrorDataSize];
            Buffer.BlockCopy(data, ExtendedParameterSize, data_tmp, 0, data_tmp.Length);

            // 復号処理
            byte[] decrypt_data = null;
            // A failed decrypt returns false before the inner command is touched.
            if (this.encryptDllClass.CRYPT_EncryptionCmdDecrypt(ref data_tmp, ref decrypt_data) != 0)
            {
                return false;
            }

            // 暗号化対象となったコマンドの受信データ(暗号化指定コマンドなし)
            this.commandToCrypt.RecieveAllData = new byte[decrypt_data.Length];

            for (int i = 0; i < decrypt_data.Length; i++)
            {
                this.commandToCrypt.RecieveAllData[i] = decrypt_data[i];
            }

            // RS部分を除外する
            var Base_data = new byte[decrypt_data.Length - this.commandToCrypt.HeaderSize];
            Buffer.BlockCopy(decrypt_data, (int)this.commandToCrypt.HeaderSize, Base_data, 0, Base_data.Length);

            // エラーコードは最終データ
            this.commandToCrypt.ErrorResultCode = Base_data[Base_data.Length - 1];

            // 復号したコマンド応答情報の受信

            // ・コマンドバイト部を除外、ＲＳ以降を送る
            if (!this.commandToCrypt.SetDataSection(Base_data))
            {
                return false;
            }

            return true;
        }
    }
}
