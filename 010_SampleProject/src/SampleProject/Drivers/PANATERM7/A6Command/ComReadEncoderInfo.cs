/*
 * Reads the encoder ID, status, single-turn position and multi-turn position from a 10-byte
 * little-endian block. The mock builds that block from MockManager's device, choosing the ID by
 * the device's nickname and taking the other values from its state.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using SampleProject.Model.Managers;

    /// <summary>
    /// エンコーダ情報読込（種別2・モード13）。送信 予備1バイト、受信 [エンコーダID(2), 状態(2), 1回転データ(4), 多回転データ(2)]
    /// （リトルエンディアン）。
    /// </summary>
    public class ComReadEncoderInfo : A6CommandBase
    {
        public ComReadEncoderInfo()
            : base(commandKind: 2, commandMode: 13, parameterSize: 1, responseSize: 11)
        {
        }

        public int EncoderId { get; private set; }

        public int Status { get; private set; }

        public int SingleTurn { get; private set; }

        public int MultiTurn { get; private set; }

        public override byte[] GetDataSection()
        {
            // One reserved byte, sent as zero.
            return new byte[this.ParameterSize];
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 10)
            {
                return false;
            }

            // The layout is ID at 0-1, status at 2-3, single-turn at 4-7 (signed) and multi-turn
            // at 8-9 (unsigned).
            this.EncoderId = BitConverter.ToUInt16(data, 0);
            this.Status = BitConverter.ToUInt16(data, 2);
            this.SingleTurn = BitConverter.ToInt32(data, 4);
            this.MultiTurn = BitConverter.ToUInt16(data, 8);
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The mock's encoder is the A7 mock's: incremental when its nickname says "inc"; the
            // status and position come from its monitor state.
            var reply = new byte[this.HeaderSize + 11];
            reply[0] = 11;
            reply[1] = (byte)this.TargetMotorNo;
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            // Lowercasing makes the match case-insensitive, so a nickname such as "Axis-INC" also
            // selects the second ID.
            Buffer.BlockCopy(BitConverter.GetBytes((ushort)((device.NickName ?? string.Empty).ToLower().IndexOf("inc") < 0 ? 0xA7B3 : 0x9408)), 0, reply, 3, 2);
            // Data offsets 2, 4 and 8 appear at reply indices 5, 7 and 11, and the ushort casts
            // keep only 16 bits of the status and multi-turn values.
            Buffer.BlockCopy(BitConverter.GetBytes((ushort)device.State.EncoderStatus), 0, reply, 5, 2);
            Buffer.BlockCopy(BitConverter.GetBytes(device.State.EncoderSingleTurn), 0, reply, 7, 4);
            Buffer.BlockCopy(BitConverter.GetBytes((ushort)device.State.EncoderMultiTurn), 0, reply, 11, 2);
            return reply;
        }
    }
}
