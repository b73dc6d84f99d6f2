using System;
using System.Linq;
using SampleProject.Drivers.WELVAREX7.A7Command;

namespace SampleProject.Drivers.PANATERM7.A7Command
{
    /// <summary>
    /// Set time offset of PANATERM7.
    /// </summary>
    public class ComSetTimeOffset : A7CommandBase
    {
        /// <summary>
        /// The Time Stamp value sent to the A7
        /// </summary>
        public UInt64 TimeStamp { get; set; }

        /// <summary>
        /// The Time Stamp value recieved from the A7
        /// </summary>
        public UInt64 RecieveTimeStamp { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ComSetTimeOffset"/> class.
        /// </summary>
        /// <param name="timeStamp">Time stamp value to send</param>
        public ComSetTimeOffset(UInt64 timeStamp) : base(10, 0x02, 16, 0x00, 0)
        {
            TimeStamp = timeStamp;
        }

        /// <summary>
        /// Get the data section.
        /// </summary>
        /// <returns>Data section bytes</returns>
        public override byte[] GetDataSection()
        {
            var data = new byte[SendDataSectionSize];
            // The timestamp is sent most significant byte first. On little-endian hosts the bytes
            // are reversed, so 0x0102 ends up as data[6] = 0x01 and data[7] = 0x02.
            var b = BitConverter.GetBytes(TimeStamp);
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(b);
            }

            for (int i = 0; i < 8; i++)
            {
                data[i] = b[i];
            }
            // The two bytes after the timestamp are always sent as zero.
            data[8] = 0;
            data[9] = 0;
            return data;
        }

        /// <summary>
        /// Set the data section.
        /// </summary>
        /// <param name="data">Data section bytes</param>
        /// <returns>Is success</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Take copies the first 8 bytes, so reversing them leaves the caller's buffer
            // unchanged.
            var subset = data.Take(8).ToArray();
            Array.Copy(data, subset, subset.Length);
            // This undoes the big-endian order used on the wire before the value is converted.
            if (BitConverter.IsLittleEndian)
            {
                Array.Reverse(subset);
            }
            RecieveTimeStamp = BitConverter.ToUInt64(subset, 0);
            // The command succeeds only when the drive echoes exactly the timestamp that was sent.
            if (RecieveTimeStamp != TimeStamp)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// Unit test response.
        /// </summary>
        /// <param name="responseCase">Response pattern.</param>
        /// <param name="productNo">Product number.</param>
        /// <param name="serialNo">Serial number.</param>
        /// <returns>Return a value indicating whether the device matching the specified pattern and product number was found.</returns>
        public override bool UnitTestResponse(Types.Enums.UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            // Echoing the sent value makes the comparison in SetDataSection pass.
            RecieveTimeStamp = TimeStamp;
            return true;
        }
    }
}
