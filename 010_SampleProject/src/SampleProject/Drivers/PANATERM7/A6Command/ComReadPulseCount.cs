/*
 * Reads the pulse output counter: the request has no body, and the reply's first four bytes become
 * PulseCount.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// パルス出力カウンタリード.
    /// </summary>
    public class ComReadPulseCount : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComReadPulseCount" /> class.</summary>
        public ComReadPulseCount()
            : base(commandKind: 2, commandMode: 1, parameterSize: 0, responseSize: 5)
        {
        }

        public long PulseCount { get; private set; }

        /// <inheritdoc/>
        public override bool SetDataSection(byte[] data)
        {
            // The value is signed 32-bit in host byte order and widened to long, so FF FF FF FF
            // gives -1.
            this.PulseCount = System.BitConverter.ToInt32(data, 0);
            return true;
        }

        /// <inheritdoc/>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The mock resets the count to 0 and returns null instead of reply bytes.
            this.PulseCount = 0L;
            return null;
        }
    }
}
