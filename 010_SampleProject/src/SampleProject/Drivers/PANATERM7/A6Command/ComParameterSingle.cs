/*
 * Reads or writes one user or system parameter in RAM by classification and number, and also
 * defines the data-less user-parameter EEPROM write. The two abstract bases own the frame layouts,
 * while the four concrete classes only choose the command mode. Their mock replies share the
 * edited device's SettingParameters, so a mock write changes what later mock reads return.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Linq;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;

    /// <summary>
    /// パラメータ1個読込。送信 [分類, 番号]、受信 4バイト値（リトルエンディアン）。
    /// ユーザーパラメータは種別7・モード0、システムパラメータは種別7・モード3。
    /// </summary>
    public abstract class ComParameterReadSingleBase : A6CommandBase
    {
        /// <summary>
        /// Selects whether the four reply bytes are read as a signed or an unsigned 32-bit value.
        /// </summary>
        private readonly bool isSigned;

        protected ComParameterReadSingleBase(byte commandMode, int assortment, int no, bool isSigned)
            : base(commandKind: 7, commandMode: commandMode, parameterSize: 2, responseSize: 5)
        {
            this.Assortment = assortment;
            this.No = no;
            this.isSigned = isSigned;
        }

        public int Assortment { get; }

        public int No { get; }

        /// <summary>読んだ値（符号なしのときは 0～0xFFFFFFFF）</summary>
        public long Value { get; private set; }

        public override byte[] GetDataSection()
        {
            // Convert.ToByte throws OverflowException for a classification or number outside
            // 0-255.
            return new[] { Convert.ToByte(this.Assortment), Convert.ToByte(this.No) };
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 4)
            {
                return false;
            }

            // For example, bytes FF FF FF FF give -1 when signed and 4294967295 when unsigned.
            this.Value = this.isSigned ? BitConverter.ToInt32(data, 0) : BitConverter.ToUInt32(data, 0);
            return true;
        }

        /// <summary>
        /// First throws InvalidOperationException when no edited device has this product and serial
        /// number.
        /// </summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock answers from the edited device's setting parameter, as the C7 reads do; a
            // parameter it lacks gives the error code 0x84.
            var param = PanatermManager.Instance.EditDevices.First(x => x.ProductNo == productNo && x.SerialNo == serialNo).Childs[0].SettingParameters
                .FirstOrDefault(p => p.Id == Parameter.GetId(this.Assortment, this.No));
            // The value goes into reply indices 3-6 below, and the last byte carries the status.
            var reply = new byte[] { 5, (byte)this.TargetMotorNo, (byte)((this.CommandMode << 4) + this.CommandKind), 0, 0, 0, 0, (byte)(param == null ? 0x84 : 0) };
            // A missing parameter sends value 0; the long is narrowed to int before its four bytes
            // are copied.
            Buffer.BlockCopy(BitConverter.GetBytes((int)(param?.Value ?? 0)), 0, reply, 3, 4);
            return reply;
        }
    }

    /// <summary>
    /// パラメータ1個書込（RAM）。送信 [分類, 番号, 4バイト値（リトルエンディアン）]、受信なし。
    /// ユーザーパラメータは種別7・モード1、システムパラメータは種別7・モード4。
    /// </summary>
    public abstract class ComParameterWriteSingleBase : A6CommandBase
    {
        /// <summary>
        /// The six data bytes are the classification, the number, then the four value bytes.
        /// </summary>
        protected ComParameterWriteSingleBase(byte commandMode, int assortment, int no)
            : base(commandKind: 7, commandMode: commandMode, parameterSize: 6, responseSize: 1)
        {
            this.Assortment = assortment;
            this.No = no;
        }

        public int Assortment { get; }

        public int No { get; }

        /// <summary>書く値</summary>
        public long WriteValue { get; set; }

        public override byte[] GetDataSection()
        {
            var data = new byte[this.ParameterSize];
            data[0] = Convert.ToByte(this.Assortment);
            data[1] = Convert.ToByte(this.No);
            // unchecked keeps the low 32 bits, so 4294967295 and -1 both go out as FF FF FF FF,
            // which matches either read mode.
            Buffer.BlockCopy(BitConverter.GetBytes(unchecked((int)this.WriteValue)), 0, data, 2, 4);
            return data;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock keeps the value in the edited device's setting parameter, which its reads
            // answer from; a parameter it lacks or a value outside its range is refused (0x84).
            var param = PanatermManager.Instance.EditDevices.First(x => x.ProductNo == productNo && x.SerialNo == serialNo).Childs[0].SettingParameters
                .FirstOrDefault(p => p.Id == Parameter.GetId(this.Assortment, this.No));
            // Min and Max are inclusive, and an out-of-range value leaves the stored value
            // unchanged.
            bool isWritten = param != null && this.WriteValue >= param.Min && this.WriteValue <= param.Max;
            if (isWritten)
            {
                param.Value = this.WriteValue;
            }

            return new byte[] { 1, (byte)this.TargetMotorNo, (byte)((this.CommandMode << 4) + this.CommandKind), (byte)(isWritten ? 0 : 0x84) };
        }
    }

    /// <summary>ユーザーパラメータ1個読込</summary>
    public class ComUserParameterReadSingle : ComParameterReadSingleBase
    {
        /// <summary>
        /// Values are read as signed unless isSigned is false.
        /// </summary>
        public ComUserParameterReadSingle(int assortment, int no, bool isSigned = true)
            : base(0, assortment, no, isSigned)
        {
        }
    }

    /// <summary>システムパラメータ1個読込</summary>
    public class ComSystemParameterReadSingle : ComParameterReadSingleBase
    {
        public ComSystemParameterReadSingle(int assortment, int no, bool isSigned = true)
            : base(3, assortment, no, isSigned)
        {
        }
    }

    /// <summary>ユーザーパラメータ1個書込（RAM）</summary>
    public class ComUserParameterWriteSingle : ComParameterWriteSingleBase
    {
        public ComUserParameterWriteSingle(int assortment, int no)
            : base(1, assortment, no)
        {
        }
    }

    /// <summary>システムパラメータ1個書込（RAM）</summary>
    public class ComSystemParameterWriteSingle : ComParameterWriteSingleBase
    {
        public ComSystemParameterWriteSingle(int assortment, int no)
            : base(4, assortment, no)
        {
        }
    }

    /// <summary>ユーザーパラメータのEEPROM書込（種別7・モード2）。送信なし、受信なし。</summary>
    public class ComWriteUserParameterToEeprom : A6CommandBase
    {
        public ComWriteUserParameterToEeprom()
            : base(commandKind: 7, commandMode: 2, parameterSize: 0, responseSize: 1)
        {
        }
    }
}
