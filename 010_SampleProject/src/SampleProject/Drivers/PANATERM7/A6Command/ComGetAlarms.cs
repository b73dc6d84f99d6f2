/*
 * Reads the alarm block and the drive status from the amplifier and decodes both at fixed byte
 * offsets. ComGetAlarms fills the AlarmAndWarningsInfo created in its constructor, writing only as
 * many entries as its lists hold and the frame provides. ComGetAmpStatus keeps only the
 * absolute-output flag. Both build mock replies from MockManager's device and return null when no
 * such device exists.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using SampleProject.Model.Alarm;
    using SampleProject.Model.Managers;

    /// <summary>
    /// アラーム情報読込（種別9・モード14）。送信 [モード]、受信 123バイト：現在のアラーム [主, 副, 時刻(4)]、
    /// アラームビット16バイト（ソフト4, ハード4 の組）、ワーニング番号、ワーニングビット16バイト、履歴14件 [主, 副, 時刻(4)]
    /// （リトルエンディアン）。
    /// </summary>
    public class ComGetAlarms : A6CommandBase
    {
        /// <summary>
        /// The size adds up as 6 current-alarm bytes + 16 alarm bits + 1 warning number + 16
        /// warning bits + 14 × 6 history bytes = 123.
        /// </summary>
        private const int DataSize = 123;

        public ComGetAlarms(int alarmListLength, int simultaneousAlarmListLength)
            : base(commandKind: 9, commandMode: 14, parameterSize: 1, responseSize: DataSize + 1)
        {
            this.AlarmAndWarnings = new AlarmAndWarningsInfo(alarmListLength, simultaneousAlarmListLength);
        }

        /// <summary>読み出したアラーム・ワーニング（0 が現在のアラーム、1～ が履歴）</summary>
        public AlarmAndWarningsInfo AlarmAndWarnings { get; private set; }

        public override byte[] GetDataSection()
        {
            return new byte[] { 0 };
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < DataSize)
            {
                return false;
            }

            var alarms = this.AlarmAndWarnings.AlarmList;
            // The frame holds at most 15 entries, the current alarm plus 14 history records; a
            // shorter list reads fewer.
            for (int i = 0; i < alarms.Length && i < 15; i++)
            {
                // The current alarm is at 0; the history records follow the warning bits at 39.
                int p = i == 0 ? 0 : 39 + ((i - 1) * 6);
                // For example, i = 3 gives p = 51: main at 51, sub at 52 and time at 53-56.
                alarms[i].AlarmNoMain = data[p];
                alarms[i].AlarmNoSub = data[p + 1];
                alarms[i].Time = BitConverter.ToUInt32(data, p + 2);
            }

            var simultaneous = this.AlarmAndWarnings.SimultaneousAlarmList;
            for (int i = 0; i < simultaneous.Length && i < 2; i++)
            {
                // Pair i starts at 6 + 8i, so the soft bits sit at 6 and 14 and the hard bits at
                // 10 and 18.
                simultaneous[i].SoftErr = BitConverter.ToInt32(data, 6 + (i * 8));
                simultaneous[i].HardErr = BitConverter.ToInt32(data, 10 + (i * 8));
            }

            this.AlarmAndWarnings.CurrentWarning = data[22];
            // The two flag arrays cover the 16 warning-bit bytes at 23-38, just before the history
            // starts at 39.
            this.AlarmAndWarnings.WarningFlg = new[] { BitConverter.ToInt32(data, 23), BitConverter.ToInt32(data, 27) };
            this.AlarmAndWarnings.WarningFlg2 = new[] { BitConverter.ToInt32(data, 31), BitConverter.ToInt32(data, 35) };
            return true;
        }

        /// <summary>モックモードではモックデバイスの現在のアラームとワーニングから応答を作る。</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            var reply = new byte[this.HeaderSize + DataSize + 1];
            reply[0] = DataSize + 1;
            reply[1] = (byte)this.TargetMotorNo;
            // Mode goes in the high nibble and kind in the low one, so mode 14 with kind 9 gives
            // 0xE9.
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            // Data offset n lands at reply index 3 + n. Among the data bytes, only the current
            // alarm numbers and the warning number are set, and the rest stay zero.
            reply[3] = (byte)device.AlarmNoMain;
            reply[4] = (byte)device.AlarmNoSub;
            reply[3 + 22] = device.WarningNo;
            return reply;
        }
    }

    /// <summary>
    /// ドライブの状態読込（種別9・モード13）。送信なし、受信 [制御モード, アラーム番号(主), アラーム番号(副),
    /// 状態フラグ(bit2 絶対値出力)]。ここでは状態フラグだけを使う。
    /// </summary>
    public class ComGetAmpStatus : A6CommandBase
    {
        public ComGetAmpStatus()
            : base(commandKind: 9, commandMode: 13, parameterSize: 0, responseSize: 5)
        {
        }

        public bool IsAbsOutputMode { get; private set; }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 4)
            {
                return false;
            }

            // This tests bit 2 of the fourth byte; for example, flags 0x06 give true.
            this.IsAbsOutputMode = (data[3] & 0x04) != 0;
            return true;
        }

        /// <summary>モックモードではモックデバイスの状態から応答を作る。</summary>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The data bytes are control mode 0, the two alarm numbers and the flag byte, followed
            // by a trailing zero.
            return new byte[] { 5, (byte)this.TargetMotorNo, (byte)((this.CommandMode << 4) + this.CommandKind),
                0, (byte)device.AlarmNoMain, (byte)device.AlarmNoSub, (byte)(device.IsAbsOutputMode ? 0x04 : 0), 0 };
        }
    }
}
