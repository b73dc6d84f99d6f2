/*
 * Holds several short status commands: the current alarm, the causes that keep the motor from
 * turning, the sub-CPU safety-check errors, and single-parameter EEPROM writes. Each read unpacks
 * its reply in SetDataSection and returns false on short data, leaving earlier results unchanged.
 * Bit sets are copied into 32-entry bool arrays starting from bit 0 of the first byte. The two
 * EEPROM writes share a base that clamps and packs the value; they differ only in kind and mode.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Collections;
    using System.Linq;
    using SampleProject.Model.Managers;

    /// <summary>
    /// 現在のアラーム読込（種別9・モード0）。送信なし、受信 [アラーム番号(主), アラーム番号(副)]。主番号0はアラームなし。
    /// </summary>
    public class ComGetCurrentAlarm : A6CommandBase
    {
        public ComGetCurrentAlarm()
            : base(commandKind: 9, commandMode: 0, parameterSize: 0, responseSize: 3)
        {
        }

        public int AlarmNoMain { get; private set; }

        public int AlarmNoSub { get; private set; }

        public bool HasAlarm => this.AlarmNoMain != 0;

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 2)
            {
                return false;
            }

            this.AlarmNoMain = data[0];
            this.AlarmNoSub = data[1];
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // Returns null when no mock device matches. Otherwise the reply is: length 3 (two
            // alarm bytes plus a zero last byte), motor number, kind/mode byte 0x09, then the
            // mock's main and sub alarm numbers.
            return new byte[] { 3, (byte)this.TargetMotorNo, (byte)((this.CommandMode << 4) + this.CommandKind), (byte)device.AlarmNoMain, (byte)device.AlarmNoSub, 0 };
        }
    }

    /// <summary>
    /// 回転しない要因の読込（種別9・モード12）。送信なし、受信 要因のビット4バイト（要因番号nはビットn-1）。
    /// </summary>
    public class ComGetNoRotateCause : A6CommandBase
    {
        public const int CauseBits = 32;

        public ComGetNoRotateCause()
            : base(commandKind: 9, commandMode: 12, parameterSize: 0, responseSize: 5)
        {
        }

        /// <summary>要因のビット（添字は要因番号-1）</summary>
        public bool[] NoRotateCause { get; } = new bool[CauseBits];

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 4)
            {
                return false;
            }

            // BitArray numbers bits from bit 0 of the first byte, so cause n is bit (n − 1) % 8 of
            // byte (n − 1) / 8; for example, cause 10 is 0x02 in the second byte.
            var bits = new BitArray(data.Take(4).ToArray());
            for (int i = 0; i < CauseBits; i++)
            {
                this.NoRotateCause[i] = bits[i];
            }

            return true;
        }
    }

    /// <summary>
    /// サブCPUの異常（安全チェックエラー）の読込：拡張コマンド（種別3・モード4）[2, 4, 0, 0, 0]、受信 [状態, 異常のビット4バイト]。
    /// </summary>
    public class ComGetSafetyCheckError : A6CommandBase
    {
        public const int CauseBits = 32;

        /// <summary>
        /// The request is the fixed 5-byte extended-command payload. The 6-byte response is one
        /// state byte, four error bytes and one more byte.
        /// </summary>
        public ComGetSafetyCheckError()
            : base(commandKind: 3, commandMode: 4, parameterSize: 5, responseSize: 5 + 1)
        {
        }

        public bool[] SafetyCheckError { get; } = new bool[CauseBits];

        public override byte[] GetDataSection()
        {
            return new byte[] { 2, 4, 0, 0, 0 };
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 5)
            {
                return false;
            }

            // Skip(1) drops the state byte, so index 0 is bit 0 of data[1].
            var bits = new BitArray(data.Skip(1).Take(4).ToArray());
            for (int i = 0; i < CauseBits; i++)
            {
                this.SafetyCheckError[i] = bits[i];
            }

            return true;
        }
    }

    /// <summary>
    /// パラメータ1個のEEPROM書込。送信 [分類, 番号, 値(4バイト、リトルエンディアン)]、受信なし。
    /// ユーザーパラメータは種別7・モード15、システムパラメータは種別8・モード11。
    /// </summary>
    public abstract class ComParameterEepromWriteSingleBase : A6CommandBase
    {
        protected ComParameterEepromWriteSingleBase(byte commandKind, byte commandMode, int assortment, int no, long value)
            : base(commandKind: commandKind, commandMode: commandMode, parameterSize: 6, responseSize: 1)
        {
            this.Assortment = assortment;
            this.No = no;
            // Clamping to the int range keeps the (int) cast in GetDataSection from wrapping, so
            // 3,000,000,000 is sent as 2,147,483,647.
            this.Value = Math.Max(int.MinValue, Math.Min(int.MaxValue, value));
        }

        public int Assortment { get; }

        public int No { get; }

        public long Value { get; }

        public override byte[] GetDataSection()
        {
            var data = new byte[this.ParameterSize];
            // Only the low byte of the class and of the number is sent, so 0x107 goes out as 0x07.
            data[0] = (byte)(this.Assortment & 0xFF);
            data[1] = (byte)(this.No & 0xFF);
            Buffer.BlockCopy(BitConverter.GetBytes((int)this.Value), 0, data, 2, 4);
            return data;
        }
    }

    /// <summary>ユーザーパラメータ1個のEEPROM書込（種別7・モード15）</summary>
    public class ComWirteSingleParameterEEPROM : ComParameterEepromWriteSingleBase
    {
        public ComWirteSingleParameterEEPROM(int assortment, int no, long value)
            : base(7, 15, assortment, no, value)
        {
        }
    }

    /// <summary>システムパラメータ1個のEEPROM書込（種別8・モード11）</summary>
    public class ComSystemParameterWirteEEPROM : ComParameterEepromWriteSingleBase
    {
        public ComSystemParameterWirteEEPROM(int assortment, int no, long value)
            : base(8, 11, assortment, no, value)
        {
        }
    }
}
