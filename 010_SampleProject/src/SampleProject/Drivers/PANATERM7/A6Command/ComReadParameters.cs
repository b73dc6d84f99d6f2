/*
 * Reads up to eight parameters in one exchange, each with its value, limits and attribute. It is
 * shared by the user read (mode 7) and the system read (mode 10), which differ only in the command
 * mode. GetDataSection turns TargetParameterIdList into eight [class, number] pairs through
 * IdListSection, which ComReadInitParameters also uses. SetDataSection parses 16-byte entries into
 * ResultParameterList, leaving null for blank slots. DummyResponse answers from the setting
 * parameters of the matching edited device.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Linq;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// パラメータ一括読込（8個まで）。送信 [分類, 番号]×8（空きは 0xFF, 0xFF）、
    /// 受信 1個16バイト [分類, 番号, 値(4), 最小値(4), 最大値(4), 属性(2)]×8（リトルエンディアン）。
    /// ユーザーパラメータは種別7・モード7、システムパラメータは種別7・モード10。
    /// </summary>
    public abstract class ComReadParametersBase : A6CommandBase
    {
        public const int Parameters = 8;

        private const int EntrySize = 16;

        /// <summary>
        /// The same blank ID marks an unused slot both when a request is built and when a reply is
        /// parsed.
        /// </summary>
        internal static readonly int BlankId = Parameter.GetId(0xFF, 0xFF);

        /// <summary>
        /// The request is 8 × 2 = 16 bytes, and the response is 8 × 16 + 1 = 129 bytes.
        /// </summary>
        protected ComReadParametersBase(byte commandMode)
            : base(commandKind: 7, commandMode: commandMode, parameterSize: Parameters * 2, responseSize: Parameters * EntrySize + 1)
        {
        }

        /// <summary>読むパラメータのID（8個まで。空きは GetId(255, 255)）</summary>
        public int[] TargetParameterIdList { get; set; } = new int[0];

        /// <summary>読んだパラメータ（空きの位置は null）</summary>
        public Parameter[] ResultParameterList { get; private set; } = new Parameter[Parameters];

        public override byte[] GetDataSection()
        {
            return IdListSection(this.TargetParameterIdList);
        }

        /// <summary>[分類, 番号]×8 の送信データ（足りない分は空き 0xFF, 0xFF）。初期値一括読込も同じ形で送る。</summary>
        internal static byte[] IdListSection(int[] ids)
        {
            var data = new byte[Parameters * 2];
            for (int i = 0; i < Parameters; i++)
            {
                // IDs past the eighth are dropped and missing ones are padded, so a list of three
                // IDs sends those three followed by five blank pairs.
                var id = i < ids.Length ? ids[i] : BlankId;
                // The class and the number are each cast to byte, so only their low eight bits are
                // sent.
                data[i * 2] = (byte)Parameter.GetAnssrotment(id);
                data[i * 2 + 1] = (byte)Parameter.GetNo(id);
            }

            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            // All 128 entry bytes must be present; the trailing byte is not required.
            if (data == null || data.Length < Parameters * EntrySize)
            {
                return false;
            }

            for (int i = 0; i < Parameters; i++)
            {
                var offset = i * EntrySize;
                var id = Parameter.GetId(data[offset], data[offset + 1]);
                if (id == BlankId)
                {
                    this.ResultParameterList[i] = null;
                    continue;
                }

                // In each entry the value is at offset 2, the minimum at 6, the maximum at 10 and
                // the attribute at 14. They are passed as minimum, maximum, value and attribute in
                // that argument order, with fixed placeholder values for the descriptive
                // arguments.
                this.ResultParameterList[i] = new Parameter(id, -1, -1, -1, 0, Properties.Resources.ForManufacturerUse,
                    "-", string.Empty, "-", BitConverter.ToInt32(data, offset + 6), BitConverter.ToInt32(data, offset + 10), BitConverter.ToInt32(data, offset + 2), BitConverter.ToUInt16(data, offset + 14),
                    0, Properties.Resources.ForManufacturerUse, string.Empty, 1.0, 0, 0, 0, 0, 0, 0, 0,
                    1, 0, 1, 0, 0, 0, 0, 0, 0, 0, string.Empty, 0, 0);
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock answers from the edited device's setting parameters, as the C7 reads do; a
            // requested parameter it lacks gives the error code 0x84.
            var parameters = PanatermManager.Instance.EditDevices.First(x => x.ProductNo == productNo && x.SerialNo == serialNo).Childs[0].SettingParameters;
            var ids = IdListSection(this.TargetParameterIdList);
            var reply = new byte[this.HeaderSize + Parameters * EntrySize + 1];
            reply[0] = (byte)(Parameters * EntrySize + 1);
            reply[1] = (byte)this.TargetMotorNo;
            // The kind/mode byte is 0x77 for the user read and 0xA7 for the system read.
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            for (int i = 0; i < Parameters; i++)
            {
                var offset = this.HeaderSize + i * EntrySize;
                reply[offset] = ids[i * 2];
                reply[offset + 1] = ids[i * 2 + 1];
                var id = Parameter.GetId(ids[i * 2], ids[i * 2 + 1]);
                // Blank slots keep the echoed 0xFF pair and zeros for their value, limits and
                // attribute.
                if (id == BlankId)
                {
                    continue;
                }

                var param = parameters.FirstOrDefault(p => p.Id == id);
                if (param == null)
                {
                    // The error code goes into the reply's last byte, so one unknown ID marks the
                    // whole reply while the other slots are still filled.
                    reply[reply.Length - 1] = 0x84;
                    continue;
                }

                // The value and limits are written as 4-byte ints and the attribute as 2 bytes,
                // matching the offsets SetDataSection reads.
                Buffer.BlockCopy(BitConverter.GetBytes((int)param.Value), 0, reply, offset + 2, 4);
                Buffer.BlockCopy(BitConverter.GetBytes((int)param.Min), 0, reply, offset + 6, 4);
                Buffer.BlockCopy(BitConverter.GetBytes((int)param.Max), 0, reply, offset + 10, 4);
                Buffer.BlockCopy(BitConverter.GetBytes((ushort)param.Attribute), 0, reply, offset + 14, 2);
            }

            return reply;
        }
    }

    /// <summary>ユーザーパラメータ一括読込（種別7・モード7）</summary>
    public class ComReadUserParameters : ComReadParametersBase
    {
        public ComReadUserParameters()
            : base(7)
        {
        }
    }

    /// <summary>システムパラメータ一括読込（種別7・モード10）</summary>
    public class ComReadSystemParameters : ComReadParametersBase
    {
        public ComReadSystemParameters()
            : base(10)
        {
        }
    }
}
