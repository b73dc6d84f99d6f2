/*
 * Reads the initial values of up to eight user parameters in one exchange. The request reuses the
 * eight [class, number] pairs built by ComReadParametersBase.IdListSection, so a short ID list is
 * padded with the blank ID. The reply is parsed six bytes per entry into ReadPatameterList, with
 * null wherever the blank ID comes back. In mock mode, DummyResponse builds the reply from the
 * parameter definitions for the mock device's product.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Linq;
    using SampleProject.Model.DeviceInformation;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// ユーザーパラメータ初期値一括読込（種別7・モード13、8個まで）。送信 [分類, 番号]×8（空きは 0xFF, 0xFF）、
    /// 受信 [分類, 番号, 初期値(4バイト、リトルエンディアン)]×8。
    /// </summary>
    public class ComReadInitParameters : A6CommandBase
    {
        public const int Parameters = 8;

        private const int EntrySize = 6;

        /// <summary>
        /// The request is 8 × 2 = 16 bytes of IDs, and the response is 8 × 6 + 1 = 49 bytes.
        /// </summary>
        public ComReadInitParameters()
            : base(commandKind: 7, commandMode: 13, parameterSize: Parameters * 2, responseSize: Parameters * EntrySize + 1)
        {
        }

        /// <summary>読むパラメータのID（空きは GetId(255, 255)）</summary>
        public int[] TargetParameterIdList { get; set; } = new int[0];

        /// <summary>読んだ初期値（空きの位置は null）</summary>
        public Parameter[] ReadPatameterList { get; } = new Parameter[Parameters];

        public override byte[] GetDataSection()
        {
            return ComReadParametersBase.IdListSection(this.TargetParameterIdList);
        }

        public override bool SetDataSection(byte[] data)
        {
            // Only the 48 entry bytes are required; the trailing byte is not checked here.
            if (data == null || data.Length < Parameters * EntrySize)
            {
                return false;
            }

            for (int i = 0; i < Parameters; i++)
            {
                var offset = i * EntrySize;
                var id = Parameter.GetId(data[offset], data[offset + 1]);
                // Every slot is reassigned on each successful call, so a blank slot also clears a
                // Parameter left over from an earlier read.
                this.ReadPatameterList[i] = id == ComReadParametersBase.BlankId ? null
                    : new Parameter(new ParameterSetting { Id = id, Value = BitConverter.ToInt32(data, offset + 2) });
            }

            return true;
        }

        /// <summary>モックモードでは、パラメータ定義の値（初期値）から応答を作る。</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            // If no mock device matches, or no definitions exist for its product, the method
            // returns null instead of reply bytes.
            var definitions = device == null ? null : PanatermManager.Instance.GetParameterDB(device.ProductNo);
            if (definitions == null)
            {
                return null;
            }

            var request = this.GetDataSection();
            var reply = new byte[this.HeaderSize + (Parameters * EntrySize) + 1];
            // The length byte 49 counts the eight entries plus the trailing byte.
            reply[0] = (byte)(Parameters * EntrySize + 1);
            reply[1] = (byte)this.TargetMotorNo;
            // The kind goes in the low nibble and the mode in the high nibble, so mode 13 with
            // kind 7 gives 0xD7.
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            for (int i = 0; i < Parameters; i++)
            {
                int p = this.HeaderSize + (i * EntrySize);
                reply[p] = request[i * 2];
                reply[p + 1] = request[i * 2 + 1];
                var id = Parameter.GetId(request[i * 2], request[i * 2 + 1]);
                // An ID that is not found in the definitions answers 0.
                var value = definitions.FirstOrDefault(x => x.Id == id)?.Value ?? 0;
                Buffer.BlockCopy(BitConverter.GetBytes((int)value), 0, reply, p + 2, 4);
            }

            return reply;
        }
    }
}
