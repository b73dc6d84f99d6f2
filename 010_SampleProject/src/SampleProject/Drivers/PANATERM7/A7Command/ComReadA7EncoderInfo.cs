using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using System;
using SampleProject.Drivers.WELVAREX7.A7Command;

namespace SampleProject.Drivers.PANATERM7.A7Command
{
    /// <summary>
    /// Get encoder information from PANATERM7.
    /// </summary>
    public class ComReadA7EncoderInfo : A7CommandBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ComReadA7EncoderInfo"/> class.
        /// </summary>
        public ComReadA7EncoderInfo()
          : base(2, 13, 7, 0x00, 0)
        {
        }

        /// <summary>
        /// Gets or sets the encoder ID.
        /// </summary>
        public int EncoderId { get; set; }

        /// <summary>
        /// Gets or sets the encoder status.
        /// </summary>
        public int Status { get; set; }

        /// <summary>
        /// Gets or sets the single turn data.
        /// </summary>
        public int SingleTurn { get; set; }

        /// <summary>
        /// Gets or sets the multi turn data.
        /// </summary>
        public int MultiTurn { get; set; }

        /// <summary>
        /// Get the data section.
        /// </summary>
        /// <returns>Data section bytes</returns>
        public override byte[] GetDataSection()
        {
            // Only a single reserved byte is meaningful, and it is always zero.
            var data = new byte[SendDataSectionSize];

            // Reserve
            data[0] = 0;

            return data;
        }

        /// <summary>
        /// Set the data section.
        /// </summary>
        /// <param name="data">Data section bytes</param>
        /// <returns>Is success</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Reply layout: encoder ID (2 bytes), status (2), single-turn (4), multi-turn (2), all
            // little-endian, 10 bytes in total.
            var index = 0;
            EncoderId = BitConverter.ToUInt16(data, index);
            index += 2;
            Status = BitConverter.ToUInt16(data, index);
            index += 2;
            // The four bytes are assembled little-endian by hand. When the top bit of byte 3 is
            // set, the result is a negative int. For example, bytes 00 00 80 00 give 0x800000.
            SingleTurn = data[index] + (data[index + 1] << 8) + (data[index + 2] << 16) + (data[index + 3] << 24);
            index += 4;
            MultiTurn = BitConverter.ToUInt16(data, index);

            return true;
        }

        /// <summary>
        /// This field is static, so the counter is shared by every instance. It grows by one per
        /// dummy call, which makes the simulated single-turn value change on each poll.
        /// </summary>
        static int dummySingleTurn = 1;

        /// <summary>
        /// Return a response to issuing command.
        /// </summary>
        /// <param name="productNo">The product no.</param>
        /// <param name="serialNo">The serial no.</param>
        /// <returns>Response.</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The match on "inc" is case-insensitive because the nickname is lowercased first.
            EncoderId = device.NickName.ToLower().IndexOf("inc") < 0 ? 0xA7B3 : 0x9408;
            dummySingleTurn++;
            SingleTurn = dummySingleTurn;
            MultiTurn = 0xFFFE;

            // The properties are set directly and null is returned, so nothing passes through
            // SetDataSection. Status keeps its previous value.
            return null;
        }

        /// <summary>
        /// Unit test response.
        /// </summary>
        /// <param name="responseCase">Response pattern.</param>
        /// <param name="productNo">Product number.</param>
        /// <param name="serialNo">Serial number.</param>
        /// <returns>Return a value indicating whether the device matching the specified pattern and product number was found.</returns>
        public override bool UnitTestResponse(UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            // These values are fixed and do not depend on responseCase or the device, and the
            // method always reports success.
            EncoderId = 0xA7B3;
            Status = 0x1;
            SingleTurn = 0x800000;
            MultiTurn = 1;

            return true;
        }
    }
}
