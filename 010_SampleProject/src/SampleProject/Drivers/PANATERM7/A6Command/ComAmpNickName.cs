/*
 * Reads and writes an amplifier's eight-character ASCII nickname, which is stored as two 32-bit
 * system parameters. The reader reuses the bulk system-parameter read with a fixed ID list and
 * rebuilds the name from the two returned values. The writer packs the name into the same two IDs
 * inside an eight-slot bulk-write frame, and NickNameIds fixes the order both sides use. In mock
 * mode both work on MockManager's device and return no reply bytes.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Text;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;
    using SampleProject.Properties;
    using SampleProject.Utility;

    /// <summary>
    /// アンプのニックネーム読込：システムパラメータ 18-77, 18-78 の2個（計8バイトの ASCII、リトルエンディアン）を
    /// システムパラメータ一括読込（種別7・モード10）で読む。
    /// </summary>
    public class ComAmpNickName : ComReadSystemParameters
    {
        /// <summary>ニックネームを収めるシステムパラメータ</summary>
        internal static readonly int[] NickNameIds = { Parameter.GetId(18, 77), Parameter.GetId(18, 78) };

        public ComAmpNickName()
        {
            // SetDataSection takes name bytes 0-3 from result 0 and bytes 4-7 from result 1, so
            // this order decides the byte order of the name.
            this.TargetParameterIdList = NickNameIds;
        }

        /// <summary>ニックネーム（未設定なら NoNameSet）</summary>
        public string NickName { get; private set; }

        public override bool SetDataSection(byte[] data)
        {
            // The base parse must succeed and both values must be present; otherwise NickName
            // keeps its previous value.
            if (!base.SetDataSection(data) || this.ResultParameterList[0] == null || this.ResultParameterList[1] == null)
            {
                return false;
            }

            var bytes = new byte[8];
            // On a little-endian machine, value 0x44434241 yields bytes 41 42 43 44, which is the
            // text "ABCD".
            Buffer.BlockCopy(BitConverter.GetBytes((int)this.ResultParameterList[0].Value), 0, bytes, 0, 4);
            Buffer.BlockCopy(BitConverter.GetBytes((int)this.ResultParameterList[1].Value), 0, bytes, 4, 4);
            this.NickName = ToDisplayName(StringUtility.GetASCIIString(bytes, 0, 8));
            return true;
        }

        /// <summary>モックモードではモックデバイスのニックネームをそのまま使い、応答は返さない。</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // A missing mock device gives null, which becomes NoNameSet; no reply bytes are
            // returned.
            this.NickName = ToDisplayName(MockManager.Instance.GetMockDevice(productNo, serialNo)?.NickName);
            return null;
        }

        private static string ToDisplayName(string name) => string.IsNullOrEmpty(name) ? Resources.NoNameSet : name;
    }

    /// <summary>
    /// アンプのニックネーム書込：システムパラメータ 18-77, 18-78 をシステムパラメータ一括書込（種別7・モード11）で書く。
    /// 送信 [分類, 番号, 値(4)]×8（空きは 0xFF, 0xFF, 0）、受信 [応答]。EEPROM へは ComWriteSystemParameterToEeprom で書く。
    /// </summary>
    public class ComWriteAmpNickName : A6CommandBase
    {
        private const int Entries = 8;

        public ComWriteAmpNickName()
            : base(commandKind: 7, commandMode: 11, parameterSize: Entries * 6, responseSize: 17)
        {
        }

        /// <summary>書くニックネーム（ASCII 8文字まで）</summary>
        public string NickName { get; set; } = string.Empty;

        public override byte[] GetDataSection()
        {
            var name = new byte[8];
            var ascii = Encoding.ASCII.GetBytes(this.NickName ?? string.Empty);
            // Longer names are cut to eight bytes and shorter ones stay zero-padded;
            // Encoding.ASCII turns non-ASCII characters into '?'.
            Buffer.BlockCopy(ascii, 0, name, 0, Math.Min(ascii.Length, name.Length));

            var data = new byte[this.ParameterSize];
            for (int i = 0; i < Entries; i++)
            {
                // Only slots 0 and 1 carry the name, and slot i copies name bytes i*4 to i*4+3.
                // For example, "ABCDEFGH" puts "ABCD" at data 2-5 and "EFGH" at data 8-11.
                if (i < ComAmpNickName.NickNameIds.Length)
                {
                    data[i * 6] = (byte)Parameter.GetAnssrotment(ComAmpNickName.NickNameIds[i]);
                    data[i * 6 + 1] = (byte)Parameter.GetNo(ComAmpNickName.NickNameIds[i]);
                    Buffer.BlockCopy(name, i * 4, data, i * 6 + 2, 4);
                }
                else
                {
                    // Unused slots are marked with 0xFF classification and number, and their value
                    // bytes stay zero.
                    data[i * 6] = 0xFF;
                    data[i * 6 + 1] = 0xFF;
                }
            }

            return data;
        }

        /// <summary>モックモードではモックデバイスのニックネームを書き換え、応答は返さない。</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device != null)
            {
                device.NickName = this.NickName;
            }

            return null;
        }
    }
}
