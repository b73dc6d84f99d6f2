/*
 * Builds a servo amplifier information read. The two-byte body is the selected information kind
 * and a history number, and the 82-byte reply is unpacked into ResponseData as a flat list of
 * integers. SystemMode is fixed at construction and later picks the field-width table that
 * SetDataSection walks, so the instance that sends must also decode. The parameterless and
 * history-number constructors choose the user or manufacturer error-incident kind from
 * PanatermManager.Instance.IsMakerMode at the moment of construction. DummyResponse fills
 * ResponseData directly instead of producing reply bytes.
 */
using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// <para>サーボアンプ情報リードコマンド.</para>
    /// <para>0xA6_0x0F_0x09.</para>
    /// <para>電文種別6byte + 本来データ2byteの8byte.</para>
    /// <para>0xA6_0x0F_0x09.</para>
    /// <para>0x81 異常発生時情報(ユーザモード).</para>
    /// <para>0x82 異常発生時情報(メーカーモード).</para>
    /// <para>0x9E 使用時間情報.</para>
    /// <para>0x9F RTEX通信エラー情報.</para>
    /// <para>0xA0 安全ユニット情報.</para>
    /// </summary>
    public class ComAmpInformationRead : A6CommandBase
    {
        /// <summary>
        ///  Initializes a new instance of the <see cref="ComAmpInformationRead" /> class.
        /// </summary>
        public ComAmpInformationRead()
            : base(9, 15, 2, 82)
        {
            this.SystemMode = PanatermManager.Instance.IsMakerMode ? WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_Manufacturer : WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_User;
        }

        /// <summary>
        /// HistoryNumber stays 0 with this constructor, so the second body byte is 0.
        /// </summary>
        public ComAmpInformationRead(WELVAREX7.Enums.System9FCommandStatus systemMode)
            : base(9, 15, 2, 82)
        {
            this.SystemMode = systemMode;
        }

        public ComAmpInformationRead(int historyNumber)
            : base(9, 15, 2, 82)
        {
            this.SystemMode = PanatermManager.Instance.IsMakerMode ? WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_Manufacturer : WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_User;
            this.HistoryNumber = historyNumber;
        }

        /// <summary>
        /// 応答値
        /// </summary>
        public List<long> ResponseData { get; private set; } = new List<long>();

        /// <summary>
        /// SytemMode
        /// </summary>
        public WELVAREX7.Enums.System9FCommandStatus SystemMode { get; private set; }

        /// <summary>
        /// 履歴番号
        /// ユーザでは0 / メーカモードでは9
        /// </summary>
        public int HistoryNumber { get; private set; }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            // Both values are cast to byte, so a HistoryNumber above 255 keeps only its low byte
            // in the default unchecked context.
            return new byte[] { (byte)this.SystemMode, (byte)this.HistoryNumber };
        }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <param name="data">受信データ.</param>
        /// <returns>処理成否.</returns>
        public override bool SetDataSection(byte[] data)
        {
            // サーボアンプ情報リードステータス
            this.ResponseData.Clear();
            // Element 0 of ResponseData is always the status byte, and decoded fields follow from
            // element 1, matching startIndex 1 below.
            this.ResponseData.Add(data[0]);

            // 長さリスト
            int[] sizeList = new int[0];

            // A SystemMode not listed here leaves sizeList empty, so ResponseData holds only the
            // status while the result code is still read from data[81].
            switch (this.SystemMode)
            {
                // 異常発生時情報
                case WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_User:
                case WELVAREX7.Enums.System9FCommandStatus.ErrorIncidentalInformation_Manufacturer:
                    // 34 fields totalling 80 bytes, so the fields occupy data[1] to data[80] and
                    // ResponseData ends with 35 entries.
                    sizeList = new int[] { 2, 2, 2, 2, 2, 4, 4, 4, 4, 4, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 2, 4, 2, 2, 2 };
                    break;

                // 使用時間情報
                case WELVAREX7.Enums.System9FCommandStatus.LifeInformation:
                    // Every table in this switch sums to 80 bytes, which keeps data[81] as the
                    // result byte; the 28- and 12-byte fields fall into the 64-bit branch below.
                    sizeList = new int[] { 4, 2, 4, 4, 4, 2, 2, 4, 2, 4, 4, 2, 2, 28, 12 };
                    break;

                // RTEX通信エラー情報
                case WELVAREX7.Enums.System9FCommandStatus.RTEXCommunicationError:
                    sizeList = new int[] { 4, 4, 4, 4, 4, 60 };
                    break;

                // 安全ユニット情報
                case WELVAREX7.Enums.System9FCommandStatus.SafetyUnitInformation:
                    sizeList = new int[] { 4, 2, 4, 4, 66 };
                    break;
            }

            int startIndex = 1;
            foreach (int size in sizeList)
            {
                byte[] rData = new byte[size];

                for (int i = 0; i < size; i++)
                {
                    rData[i] = data[startIndex + i];
                }

                // Widths up to 2 are read as signed 16-bit and up to 4 as signed 32-bit. Larger
                // widths are read as 64-bit from only their first 8 bytes. BitConverter uses host
                // byte order, so on a little-endian host the bytes 0xFF 0xFF give -1, not 65535.
                if (size <= 2)
                {
                    this.ResponseData.Add(BitConverter.ToInt16(rData, 0));
                }
                else if (size <= 4)
                {
                    this.ResponseData.Add(BitConverter.ToInt32(rData, 0));
                }
                else
                {
                    this.ResponseData.Add(BitConverter.ToInt64(rData, 0));
                }

                startIndex += size;
            }

            // Index 81 follows 1 status byte and 80 field bytes, so data shorter than 82 bytes
            // makes the indexing above or here throw.
            this.ErrorResultCode = data[81];
            return true;
        }

        /// <summary>
        /// ダミー応答データ.
        /// </summary>
        /// <param name="productNo">型式.</param>
        /// <param name="serialNo">シリアルNo.</param>
        /// <returns>ダミー応答データ.</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // ResponseData gets 1 through 100 in order, and null is returned in place of reply
            // bytes.
            this.ResponseData.Clear();
            for (long j = 1; j <= 100; j++)
            {
                this.ResponseData.Add(j);
            }

            return null;
        }
    }
}
