/*
 * Asks the amplifier to clear the drive recorder history, and checks that the reply echoes the
 * clear mode.
 */
using CyleVik;
using SampleProject.Types.Enums;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    ///  <para>ドライブレコーダ履歴クリア要求</para>
    ///  <para>アンプに対して、ドライブレコーダの要求で取得した履歴を削除する要求を発行する。</para>
    /// </summary>
    public class ComDriveRecorderHistoryClear : A7CommandBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComDriveRecorderHistoryClear(DriveRecorderHistoryClearMode clearMode) : base(0x10, 0x10, 0x07, 0x00, 0x00)
        {
            ClearMode = clearMode;
        }

        /// <summary>
        /// クリアモード
        /// </summary>
        public DriveRecorderHistoryClearMode ClearMode { get; set; } = 0;

        /// <summary>
        /// データ部の取得
        /// </summary>
        /// <returns>byte[]</returns>
        public override byte[] GetDataSection()
        {
            byte[] bytes = new byte[SendDataSectionSize];

            // Any nonzero mode is sent as 1 and zero is sent as 0. The remaining bytes of the
            // SendDataSectionSize array stay zero.
            bytes[0] = (((byte)ClearMode == 0) ? (byte)0 : (byte)1);

            return bytes;
        }

        /// <summary>
        /// 応答データから、データ部の設定
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>bool</returns>
        public override bool SetDataSection(byte[] data)
        {
            // 要求したクリアモードと応答が一致しない場合はエラー
            if (data[0] != (byte)ClearMode)
            {
                // The reply is compared with the raw ClearMode value, not the 0 or 1 that was
                // sent. A mode value above 1 passes only if the reply carries that same value.
                return false;
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // No mock reply is produced; this returns null for every device.
            return null;
        }
    }
}
