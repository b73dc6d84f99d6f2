namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using SampleProject.Drivers.PANATERM7.A6Command;

    /// <summary>
    /// RTEX無通信監視リード.
    /// <para>0xA6_0xB_0x44.</para>
    /// <para>電文種別5byte + 本体データ7byteの12byte.</para>
    /// </summary>
    public class ComRTEXState : A6CommandBase
    {
        /// <summary>
        /// Static, so the dummy sequence index is shared across all instances and persists between
        /// them.
        /// </summary>
        private static int dummyResponseState;

        private readonly byte rtexConnumcationCycle = 10;

        /// <summary>Initializes a new instance of the <see cref="ComRTEXState" /> class.</summary>
        /// <param name="classification">機能No. 区分.</param>
        public ComRTEXState(FuncNoClassification classification = FuncNoClassification.RTEX_CYCLE_AVERAGE)
            : base(3, 4, 5, 5 + 1)
        {
            // The communication cycle is always sent as 10 unless the caller overwrites
            // Expansion1.
            this.Expansion1 = this.rtexConnumcationCycle;
            this.FuncNo = (byte)classification;
        }

        /// <summary>
        /// Gets or sets 機能No. 区分.
        /// </summary>
        public byte FuncNo { get; set; }

        /// <summary>
        /// Gets or sets 拡張1.
        /// RTEX通信周期.
        /// 選択肢：0 ,1, 2, 4 3,5,8 2,4,8 2.5, 5,10.
        /// </summary>
        public byte Expansion1 { get; set; }


        /// <summary>
        /// Gets or sets 拡張2.
        /// </summary>
        public byte Expansion2 { get; set; }

        /// <summary>
        /// Gets or sets 拡張3.
        /// </summary>
        public byte Expansion3 { get; set; }

        /// <summary>
        /// Gets or sets 拡張4.
        /// </summary>
        public byte Expansion4 { get; set; }

        /// <summary>
        /// Gets or sets リード数データ.
        /// (ns 単位)
        /// 1048575ns => 約1ms
        /// </summary>
        public int ResultValue { get; set; }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            command[0] = this.FuncNo;
            command[1] = this.Expansion1;
            command[2] = this.Expansion2;
            command[3] = this.Expansion3;
            command[4] = this.Expansion4;

            return command;
        }

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <param name="data">受信データ.</param>
        /// <returns>処理成否.</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Skips body byte 0 and reads bytes 1 to 4 as a little-endian Int32 in nanoseconds.
            this.ResultValue = System.BitConverter.ToInt32(data, 1);
            return true;
        }

        /// <inheritdoc />
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            List<int> results = new List<int>()
            {
                500250, 500250, 499750, 500, 500, 500251, 500250, 499750, 600, 600,
                500250, 500251, 499750, 500, 500, 500250, 500250, 499749, 600, 600,
            };

            // Wraps back to the start, so repeated calls cycle through the 20 sample values.
            if (dummyResponseState >= results.Count)
            {
                dummyResponseState = 0;
            }

            this.ResultValue = results[dummyResponseState];
            dummyResponseState++;

            return base.DummyResponse(productNo, serialNo);
        }
    }
}
