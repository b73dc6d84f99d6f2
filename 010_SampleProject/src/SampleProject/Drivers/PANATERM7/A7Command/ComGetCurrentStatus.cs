/*
 * Reads the drive's present state in one exchange. GetDataSection sends a single byte, and
 * SetDataSection decodes the reply into the state flags, the current alarm, the warning fields,
 * the timestamp and a variable number of simultaneous-alarm pairs. The decoded values go into the
 * properties and into an AlarmAndWarningsInfo whose arrays are sized in the constructor. In mock
 * mode, DummyResponse builds a framed reply from the mock device and places the fields at the same
 * data offsets that SetDataSection reads.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using SampleProject.Drivers.WELVAREX7.A7Command;
    using SampleProject.Model.Alarm;
    using SampleProject.Model.Managers;

    /// <summary>
    /// 現在の状態（アラーム・同時発生アラーム・ワーニング・状態フラグ・タイムスタンプ）を読み出すコマンド(0x09 0x0D)。
    /// 送信 [0xFF]、受信 [0xFF, 状態フラグ(bit0 サーボON, bit1 USBバスパワー, bit2 絶対値出力),
    /// アラーム(主, 副, 要因), ワーニング番号, ワーニングビット(4), ワーニングビット2(4), タイムスタンプ(8),
    /// 同時発生アラーム(ソフト4, ハード4)×n]（リトルエンディアン）。
    /// </summary>
    public class ComGetCurrentStatus : A7CommandBase
    {
        /// <summary>
        /// Data offset of the first simultaneous-alarm pair and the shortest data section
        /// SetDataSection accepts, because every fixed field lies before it.
        /// </summary>
        private const int SimultaneousOffset = 23;

        /// <summary>
        /// 現在の状態を読み出すコマンドを初期化する。
        /// </summary>
        /// <param name="alarmListLength">アラーム一覧の長さ</param>
        /// <param name="simultaneousAlarmListLength">同時発生アラームの数</param>
        public ComGetCurrentStatus(int alarmListLength, int simultaneousAlarmListLength)
            : base(0x09, 0x0D, 0x07)
        {
            // The arrays are allocated once here and then overwritten in place by each decode;
            // with alarmListLength 0 the reply's alarm bytes are never stored.
            this.AlarmAndWarnings = new AlarmAndWarningsInfo(alarmListLength, simultaneousAlarmListLength);
        }

        /// <summary>読み出したアラーム・ワーニング（0 が現在のアラーム）</summary>
        public AlarmAndWarningsInfo AlarmAndWarnings { get; private set; }

        /// <summary>
        /// Bit 0 of data byte 1 in the last reply that was decoded successfully.
        /// </summary>
        public bool IsServoON { get; private set; }

        /// <summary>
        /// Bit 1 of data byte 1.
        /// </summary>
        public bool IsUsbBP { get; private set; }

        /// <summary>
        /// Bit 2 of data byte 1.
        /// </summary>
        public bool IsAbsOutputMode { get; private set; }

        /// <summary>ドライブの時刻（0 は未設定）</summary>
        public ulong TimeStamp { get; private set; }

        /// <inheritdoc />
        public override byte[] GetDataSection()
        {
            // The request's data section is the single byte 0xFF.
            return new byte[] { 0xFF };
        }

        /// <inheritdoc />
        public override bool SetDataSection(byte[] data)
        {
            // Short or null data is rejected before any property is touched, so a failed decode
            // leaves the previous values unchanged.
            if (data == null || data.Length < SimultaneousOffset)
            {
                return false;
            }

            this.IsServoON = (data[1] & 0x01) != 0;
            this.IsUsbBP = (data[1] & 0x02) != 0;
            this.IsAbsOutputMode = (data[1] & 0x04) != 0;
            // This guard keeps an empty alarm list from throwing; in that case the three alarm
            // bytes are ignored.
            if (this.AlarmAndWarnings.AlarmList.Length > 0)
            {
                this.AlarmAndWarnings.AlarmList[0].AlarmNoMain = data[2];
                this.AlarmAndWarnings.AlarmList[0].AlarmNoSub = data[3];
                this.AlarmAndWarnings.AlarmList[0].AlarmNoFactor = data[4];
            }

            this.AlarmAndWarnings.CurrentWarning = data[5];
            // Each warning field is replaced by a new one-element array. BitConverter reads in
            // host byte order, which matches the little-endian reply on little-endian machines.
            this.AlarmAndWarnings.WarningFlg = new[] { BitConverter.ToInt32(data, 6) };
            this.AlarmAndWarnings.WarningFlg2 = new[] { BitConverter.ToInt32(data, 10) };
            // The timestamp occupies data bytes 14 through 21.
            this.TimeStamp = BitConverter.ToUInt64(data, 14);

            // Entries the reply does not carry stay zero.
            var list = this.AlarmAndWarnings.SimultaneousAlarmList;
            // The loop stops at whichever ends first, the list or the complete pairs in the data.
            // For example, 39 bytes hold (39 - 23) / 8 = 2 pairs, so with a list of 4 only entries
            // 0 and 1 are written on this call.
            for (int i = 0; i < list.Length && SimultaneousOffset + (i * 8) + 8 <= data.Length; i++)
            {
                // Each pair is 8 bytes, with the soft bits at +0 and the hard bits at +4.
                list[i].SoftErr = BitConverter.ToInt32(data, SimultaneousOffset + (i * 8));
                list[i].HardErr = BitConverter.ToInt32(data, SimultaneousOffset + (i * 8) + 4);
            }

            return true;
        }

        /// <summary>
        /// モックモードで通信するとき、モックデバイスの状態から応答を作成する。
        /// </summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // Returns null when no mock device matches the product and serial numbers.
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The data size is the fixed part plus 8 bytes per simultaneous alarm; with 4 entries
            // it is 23 + 4 * 8 = 55.
            int size = SimultaneousOffset + (this.AlarmAndWarnings.SimultaneousAlarmList.Length * 8);
            // The buffer holds the header, then the data section, then one trailing byte that
            // stays zero because nothing writes it.
            var reply = new byte[this.HeaderSize + size + 1];
            // The size is stored low byte first, so 55 gives 0x37, 0x00; kind 0x09 and mode 0x0D
            // follow.
            var header = new byte[] { 0xFF, (byte)this.TargetMotorNo, 0x0E, (byte)(size & 0xFF), (byte)(size >> 8), 0x09, 0x0D, 0xFF, 0xFF };
            Buffer.BlockCopy(header, 0, reply, 0, header.Length);

            // Only the echo byte, state bits, alarm numbers, warning number and timestamp are
            // filled in; the warning bits and all simultaneous-alarm pairs stay zero.
            int p = this.HeaderSize;
            reply[p] = 0xFF;
            // Packs the device flags into the same bits that SetDataSection tests: servo on =
            // 0x01, USB bus power = 0x02, absolute output = 0x04.
            reply[p + 1] = (byte)((device.IsServoOn ? 0x01 : 0) | (device.IsUsbBP ? 0x02 : 0) | (device.IsAbsOutputMode ? 0x04 : 0));
            // The cast keeps only the low byte of each alarm number.
            reply[p + 2] = (byte)device.AlarmNoMain;
            reply[p + 3] = (byte)device.AlarmNoSub;
            reply[p + 4] = (byte)device.AlarmNoFactor;
            reply[p + 5] = device.WarningNo;
            // The timestamp goes at data offset 14, where SetDataSection reads it back.
            Buffer.BlockCopy(BitConverter.GetBytes(device.Timestamp), 0, reply, p + 14, 8);
            return reply;
        }
    }
}
