/*
 * Builds the two-byte send data for the amplifier I/O detach command from an output-signal bitmask
 * and a direction flag.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// アンプ入出力の切り離し（種別1・モード13）。送信 [出力信号, 反転(1)/正転(0)]、受信 [応答]。
    /// </summary>
    public class ComDetachAmpIo : A6CommandBase
    {
        public ComDetachAmpIo()
            : base(commandKind: 1, commandMode: 13, parameterSize: 2, responseSize: 2)
        {
        }

        /// <summary>出力信号（ビット i がピングループ i）</summary>
        public byte OutputSignal { get; set; }

        public bool IsReverse { get; set; }

        public override byte[] GetDataSection()
        {
            // For example, OutputSignal 0x05 with IsReverse set sends {0x05, 0x01}.
            return new byte[] { this.OutputSignal, (byte)(this.IsReverse ? 1 : 0) };
        }
    }
}
