/*
 * Packs and unpacks the waveform-graph commands: trigger and sampling setup, the four measured
 * channels, the digital-signal set, and block-wise reading of captured samples. Each setup class
 * has a SendParameter that the caller fills, whose Mode selects write (0) or read (1). It also has
 * a RecvParameter that SetDataSection always marks as Read and fills from the reply. Samples
 * arrive one 128-byte block per channel as 16- or 32-bit values. The mocks either echo the request
 * or synthesize data from the edited device or from a ramp.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Linq;
    using SampleProject.Model.Managers;
    using SampleProject.Model.WaveGraphic;
    using SampleProject.Types.Enums;

    /// <summary>
    /// 波形グラフの起動条件（種別10・モード3）。送信 [モード(0 書込、1 読込), サンプル時間(2、負は平均化), トリガ位置, トリガ条件,
    /// トリガA(対象, フィルタ, レベル(4), スロープ, 遅延), トリガB(同)]（リトルエンディアン）、受信は同じ並び。
    /// サンプル時間はサンプリング周期を最小周期で割った数。
    /// </summary>
    public class ComWaveGraphicBoot : A6CommandBase
    {
        /// <summary>
        /// This is forced to at least 1 so the division in GetDataSection cannot divide by zero,
        /// and received counts scale back by the same unit.
        /// </summary>
        private readonly int samplingCycleMin;
        private readonly bool triggerAveraging;

        /// <summary>
        /// The 21 data bytes are: mode, 2-byte sample time, trigger position, combination, then two
        /// 8-byte trigger blocks at offsets 5 and 13.
        /// </summary>
        public ComWaveGraphicBoot(int samplingCycleMin, bool triggerAveraging)
            : base(commandKind: 10, commandMode: 3, parameterSize: 21, responseSize: 22)
        {
            this.samplingCycleMin = Math.Max(samplingCycleMin, 1);
            this.triggerAveraging = triggerAveraging;
        }

        public WaveGraphicBootParameter SendParameter { get; set; } = new WaveGraphicBootParameter();

        public WaveGraphicBootParameter RecvParameter { get; } = new WaveGraphicBootParameter();

        /// <summary>読んだトリガの平均化</summary>
        public bool IsTriggerAveraging { get; private set; }

        public override byte[] GetDataSection()
        {
            var data = new byte[this.ParameterSize];
            data[0] = this.SendParameter.Mode == WaveGraphicMode.Write ? (byte)0 : (byte)1;
            // The cycle divided by the minimum is cast to short and truncates. A cycle of 250 with
            // a minimum of 50 sends 5, or −5 (bytes 0xFB 0xFF) when averaging. A cycle of 120
            // sends 2, which reads back as 100.
            var sampleTime = (short)(this.SendParameter.SamplingCycle / this.samplingCycleMin);
            Buffer.BlockCopy(BitConverter.GetBytes(this.triggerAveraging ? (short)-sampleTime : sampleTime), 0, data, 1, 2);
            data[3] = (byte)this.SendParameter.TrgPosition;
            data[4] = (byte)this.SendParameter.TrgCombination;
            for (int i = 0; i < 2; i++)
            {
                // A missing trigger entry is sent as a default TriggerParameter, so both 8-byte
                // blocks are always written.
                var trigger = this.SendParameter.TriggerParameters[i] ?? new TriggerParameter();
                var offset = 5 + i * 8;
                data[offset] = trigger.TrgTarget;
                data[offset + 1] = trigger.Filter;
                Buffer.BlockCopy(BitConverter.GetBytes(trigger.TrgLevels), 0, data, offset + 2, 4);
                data[offset + 6] = (byte)trigger.TrgSlope;
                data[offset + 7] = trigger.Delay;
            }

            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            // The reply uses the same 21-byte layout as the request.
            if (data == null || data.Length < 21)
            {
                return false;
            }

            var sampleTime = BitConverter.ToInt16(data, 1);
            // The sign carries the averaging flag and Math.Abs restores the count; for example, −5
            // with a minimum of 50 gives averaging on and a cycle of 250.
            this.IsTriggerAveraging = sampleTime < 0;
            // The mode is set to Read without looking at data[0].
            this.RecvParameter.Mode = WaveGraphicMode.Read;
            this.RecvParameter.SamplingCycle = Math.Abs(sampleTime) * this.samplingCycleMin;
            this.RecvParameter.TrgPosition = (TriggerPosition)data[3];
            this.RecvParameter.TrgCombination = (TriggerCombination)data[4];
            for (int i = 0; i < 2; i++)
            {
                var offset = 5 + i * 8;
                // TriggerParameters must already hold two slots; each slot gets a new object
                // instead of being updated in place.
                this.RecvParameter.TriggerParameters[i] = new TriggerParameter
                {
                    TrgTarget = data[offset],
                    Filter = data[offset + 1],
                    TrgLevels = BitConverter.ToInt32(data, offset + 2),
                    TrgSlope = (TriggerSlope)data[offset + 6],
                    Delay = data[offset + 7],
                };
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo) => this.EchoResponse();
    }

    /// <summary>
    /// 波形グラフの測定項目（種別10・モード7）。送信 [モード(0 書込、1 読込), 項目ch1～ch4]、受信は同じ並び。
    /// </summary>
    public class ComWaveGraphicMeasurement : A6CommandBase
    {
        public const int ChannelCount = 4;

        public ComWaveGraphicMeasurement()
            : base(commandKind: 10, commandMode: 7, parameterSize: 1 + ChannelCount, responseSize: 2 + ChannelCount)
        {
        }

        public WaveGraphicMeasurementParameter SendParameter { get; set; } = new WaveGraphicMeasurementParameter(ChannelCount);

        public WaveGraphicMeasurementParameter RecvParameter { get; } = new WaveGraphicMeasurementParameter(ChannelCount);

        public override byte[] GetDataSection()
        {
            var data = new byte[this.ParameterSize];
            data[0] = this.SendParameter.Mode == WaveGraphicMode.Write ? (byte)0 : (byte)1;
            // The loop stops at four channels or at the end of Channels, whichever comes first;
            // channels that are missing are sent as 0.
            for (int i = 0; i < ChannelCount && i < this.SendParameter.Channels.Length; i++)
            {
                data[1 + i] = (byte)this.SendParameter.Channels[i];
            }

            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            // Only the four channel bytes after the mode byte are stored; the mode byte is not.
            if (data == null || data.Length < 1 + ChannelCount)
            {
                return false;
            }

            this.RecvParameter.Mode = WaveGraphicMode.Read;
            for (int i = 0; i < ChannelCount; i++)
            {
                this.RecvParameter.Channels[i] = data[1 + i];
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // As the A7 mock: a write is echoed, a read answers the edited device's measurement channels.
            var reply = new byte[this.HeaderSize + 2 + ChannelCount];
            // The length byte 6 counts the mode, the four channels and one trailing byte.
            reply[0] = 2 + ChannelCount;
            reply[1] = (byte)this.TargetMotorNo;
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            // The request lands at index 3, so the mode sits at 3 and the channels at 4 to 7.
            this.GetDataSection().CopyTo(reply, 3);
            var device = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.ProductNo == productNo && d.SerialNo == serialNo);
            // A write, or a read with no matching edited device, returns the request unchanged. A
            // read for a matching device overwrites bytes 4 to 7 with that device's channels.
            if (this.SendParameter.Mode != WaveGraphicMode.Write && device != null)
            {
                for (int i = 0; i < ChannelCount; i++)
                {
                    reply[4 + i] = (byte)device.WaveGraphicParameter.MeasurementParameter.Channels[i];
                }
            }

            return reply;
        }
    }

    /// <summary>
    /// 波形グラフのデジタル信号のまとめ（種別10・モード8）。送信 [モード(0 書込、1 読込), 信号番号×16]、受信は同じ並び。
    /// </summary>
    public class ComWaveGraphicDigitalSignalPackage : A6CommandBase
    {
        public ComWaveGraphicDigitalSignalPackage()
            : base(commandKind: 10, commandMode: 8, parameterSize: 1 + WaveGraphicDigitalSignalPackageParameter.ChannelCount, responseSize: 2 + WaveGraphicDigitalSignalPackageParameter.ChannelCount)
        {
        }

        public WaveGraphicDigitalSignalPackageParameter SendParameter { get; set; } = new WaveGraphicDigitalSignalPackageParameter();

        public WaveGraphicDigitalSignalPackageParameter RecvParameter { get; } = new WaveGraphicDigitalSignalPackageParameter();

        public override byte[] GetDataSection()
        {
            var data = new byte[this.ParameterSize];
            data[0] = this.SendParameter.Mode == WaveGraphicMode.Write ? (byte)0 : (byte)1;
            // DataType must hold at least ChannelCount bytes; BlockCopy throws ArgumentException
            // if it is shorter.
            Buffer.BlockCopy(this.SendParameter.DataType, 0, data, 1, WaveGraphicDigitalSignalPackageParameter.ChannelCount);
            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            if (data == null || data.Length < 1 + WaveGraphicDigitalSignalPackageParameter.ChannelCount)
            {
                return false;
            }

            this.RecvParameter.Mode = WaveGraphicMode.Read;
            // The bytes are copied into the existing DataType array, so any reference to that
            // array sees the new values.
            Buffer.BlockCopy(data, 1, this.RecvParameter.DataType, 0, WaveGraphicDigitalSignalPackageParameter.ChannelCount);
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo) => this.EchoResponse();
    }

    /// <summary>
    /// 波形グラフのデータ読込（種別10・モード6）。送信 [ブロック番号, ch]、受信 [ブロック番号, ch, データ128バイト]
    /// （16ビットなら64点、32ビットなら32点、リトルエンディアン）。
    /// </summary>
    public class ComWaveGraphicSplitReading : A6CommandBase
    {
        public const int DataBytes = 128;

        /// <summary>
        /// The response is 2 + 128 + 1 = 131 bytes: the echoed block and channel, the data, and one
        /// more byte.
        /// </summary>
        public ComWaveGraphicSplitReading(byte dataBlockNo, byte channel, bool is16bit = true)
            : base(commandKind: 10, commandMode: 6, parameterSize: 2, responseSize: 2 + DataBytes + 1)
        {
            this.DataBlockNo = dataBlockNo;
            this.Channel = channel;
            this.Is16bit = is16bit;
            // 128 bytes give 64 points at 16 bits or 32 points at 32 bits.
            this.ResultData = new int[is16bit ? DataBytes / 2 : DataBytes / 4];
        }

        public byte DataBlockNo { get; }

        public byte Channel { get; }

        public bool Is16bit { get; }

        public int[] ResultData { get; }

        public override byte[] GetDataSection()
        {
            return new[] { this.DataBlockNo, this.Channel };
        }

        public override bool SetDataSection(byte[] data)
        {
            // A reply must hold the echoed block and channel plus all 128 data bytes, 130 bytes in
            // total.
            if (data == null || data.Length < 2 + DataBytes)
            {
                return false;
            }

            for (int i = 0; i < this.ResultData.Length; i++)
            {
                // A 16-bit value i starts at 2 + 2i and a 32-bit value i at 2 + 4i; both layouts
                // end at byte 129.
                this.ResultData[i] = this.Is16bit ? BitConverter.ToInt16(data, 2 + i * 2) : BitConverter.ToInt32(data, 2 + i * 4);
            }

            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // As the A7 mock: each channel's block is a ramp from channel x (block + 1).
            var reply = new byte[this.HeaderSize + 2 + DataBytes + 1];
            // The length byte is 131, the same as the response size.
            reply[0] = 2 + DataBytes + 1;
            reply[1] = (byte)this.TargetMotorNo;
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            reply[3] = this.DataBlockNo;
            reply[4] = this.Channel;
            for (int i = 0; i < this.ResultData.Length; i++)
            {
                // Channel 2 and block 3 give a start value of 8, so the 16-bit samples are 8, 9,
                // …, 71.
                int value = this.Channel * (this.DataBlockNo + 1) + i;
                var bytes = this.Is16bit ? BitConverter.GetBytes((short)value) : BitConverter.GetBytes(value);
                // Sample data starts at index 5, after the three header bytes and the echoed block
                // and channel.
                bytes.CopyTo(reply, 5 + i * bytes.Length);
            }

            return reply;
        }
    }
}
