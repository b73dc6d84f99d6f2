/*
 * Builds the white-noise request and decodes its echo. The 7-byte body packs sampling rate and
 * mode into one byte, followed by amplitude, offset and the fixed sample count. SetDataSection
 * reads the reply back in the same layout into the Recv properties. MockDataCounter is static, so
 * every instance's GetDataSection call bumps one shared count.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Text;
    using SampleProject.Types.Enums;

    /// <summary>
    /// ホワイトノイズ出力要求、保存サンプリングデータ及び終了処理コマンド.
    /// </summary>
    public class ComApplyWhiteNoise : A6CommandBase
    {
        /// <summary>
        /// This is always sent as the sample count; instance settings cannot change it.
        /// </summary>
        public const short SamplingDataCount = 4096;

        public ComApplyWhiteNoise(FftMeasureMode mode)
            : base(10, 4, 7, 8)
        {
            this.Mode = (byte)mode;
        }

        public static int MockDataCounter { get; set; } = 0;

        /// <summary>
        /// Gets or sets サンプリング周波数.
        /// </summary>
        public byte SamplingRate { get; set; }

        public byte Mode { get; set; }

        /// <summary>
        /// Gets or sets 片側振幅指令.
        /// </summary>
        public short OnesidedAmplitude { get; set; }

        /// <summary>
        /// Gets or sets オフセット.
        /// </summary>
        public short Offset { get; set; }


        /// <summary>
        /// 受信が始まる前のサンプリング周波数.
        /// </summary>
        public byte RecvSamplingRate { get; private set; }

        /// <summary>
        /// 受信が始まる前のモード番号.
        /// </summary>
        public byte RecvMode { get; private set; }

        /// <summary>
        /// 受信が始まる前の片側振幅指令.
        /// </summary>
        public short RecvOnesidedAmplitude { get; private set; }

        /// <summary>
        /// 受信が始まる前のオフセット.
        /// </summary>
        public short RecvOffset { get; private set; }

        /// <summary> 
        /// サンプリングデータ数.
        /// </summary>
        public short RecvSamplingDataCount { get; private set; }

        /// <summary>
        /// Gets 結果№20=002D 結果）サーボOFF指令エラー.
        /// </summary>
        public bool ResultIsServoOffError => (this.ErrorResultCode & 0x04) > 0;

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Rate goes in the low nibble and mode in the high nibble. For example, rate 3 and
            // mode 2 give 3 + 32 = 35 (0x23). A rate above 15 spills into the mode bits.
            command[0] = (byte)(this.SamplingRate + (this.Mode << 4));
            // Each short is split into two bytes in host order. On a little-endian host, 1000
            // becomes 0xE8 then 0x03, and 4096 below becomes 0x00 then 0x10.
            var amptd = BitConverter.GetBytes(this.OnesidedAmplitude);
            command[1] = amptd[0];
            command[2] = amptd[1];
            var offset = BitConverter.GetBytes(this.Offset);
            command[3] = offset[0];
            command[4] = offset[1];
            var samplingCnt = BitConverter.GetBytes(SamplingDataCount);
            command[5] = samplingCnt[0];
            command[6] = samplingCnt[1];

            MockDataCounter++;

            return command;
        }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <param name="data">受信データ.</param>
        /// <returns>処理成否.</returns>
        public override bool SetDataSection(byte[] data)
        {
            // This mirrors GetDataSection's layout: low nibble is rate, high nibble is mode, then
            // three shorts at offsets 1, 3 and 5, so data needs at least 7 bytes.
            this.RecvSamplingRate = (byte)(data[0] & 0x0F);
            this.RecvMode = (byte)(data[0] >> 4);
            this.RecvOnesidedAmplitude = BitConverter.ToInt16(data, 1);
            this.RecvOffset = BitConverter.ToInt16(data, 3);
            this.RecvSamplingDataCount = BitConverter.ToInt16(data, 5);

            return true;
        }
    }
}
