/*
 * Builds the request and decodes the reply for a command that reads incidental values of one error
 * history entry, and simulates that reply for mock devices. The width list passed to the
 * constructor drives both SetDataSection and DummyResponse, which walk it in order. GetDataSection
 * sends only the maker mode flag and the history number. Each decoded value is appended to
 * IncidentalInformations.
 */
using System;
using System.Collections.Generic;
using SampleProject.Model.Managers;
using SampleProject.Utility;
using SampleProject.Drivers.WELVAREX7.A7Command;

namespace SampleProject.Drivers.PANATERM7.A7Command
{
    /// <summary>
    /// Get error additional form PANATERM7.
    /// </summary>
    public class ComGetErrorAdditionalInformation : A7CommandBase
    {
        /// <summary>
        /// Incidental information (int16 or int32 each)
        /// </summary>
        public List<long?> IncidentalInformations { get; private set; } = new List<long?>();

        /// <summary>
        /// History number
        /// </summary>
        private readonly int historyNo;

        /// <summary>
        /// Maker mode flag
        /// </summary>
        private readonly bool isMakerMode;

        /// <summary>
        /// Byte width of each incidental field, in reply order; only widths 2 and 4 produce a
        /// value.
        /// </summary>
        private readonly int[] indexList;

        /// <summary>
        /// Initializes a new instance of the <see cref="ComGetErrorAdditionalInformation"/> class.
        /// </summary>
        /// <param name="historyNo">History number</param>
        /// <param name="isMakerMode">Maker mode flag</param>
        /// <param name="sizeList">Index list</param>
        public ComGetErrorAdditionalInformation(int historyNo, bool isMakerMode, int[] sizeList)
          : base(9, 15, 8, 0x00, 0)
        {
            this.historyNo = historyNo;
            this.isMakerMode = isMakerMode;
            this.indexList = sizeList;
        }

        /// <summary>
        /// Get the data section.
        /// </summary>
        /// <returns>Data section bytes</returns>
        public override byte[] GetDataSection()
        {
            var data = new byte[SendDataSectionSize];
            data[0] = isMakerMode ? (byte)1 : (byte)0;
            // Only the low 8 bits are sent, so a history number of 300 goes out as 44.
            data[1] = (byte)this.historyNo;

            return data;
        }

        /// <summary>
        /// Set the data section.
        /// </summary>
        /// <param name="data">Data section bytes</param>
        /// <returns>Is success</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Fields start after the first two bytes of the data section.
            int index = 2;

            // Cleared first so that parsing a second reply does not append to the values of the
            // first.
            IncidentalInformations.Clear();

            for(int i = 0; i < indexList.Length; i++)
            {
                
                if (indexList[i] == 2)
                {
                    var value = BitConverter.ToInt16(data, index);
                    IncidentalInformations.Add(value);
                }
                else if (indexList[i] == 4)
                {
                    var value = BitConverter.ToInt32(data, index);
                    IncidentalInformations.Add(value);
                }

                // The offset moves on for every width, so other widths are skipped without adding
                // a value. For example, widths {2, 4, 3, 2} read at offsets 2 and 4, skip 8 to 10,
                // then read at 11.
                index = index + indexList[i];
            }


            // Always reports success. Data too short for the widths makes BitConverter throw
            // instead of returning false.
            return true;
        }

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
                // No mock device is registered for this product and serial number, so there is no
                // simulated reply.
                return null;
            }

            var dummy = new byte[219];
            
            dummy[0] = 197;
            dummy[1] = (byte)this.TargetMotorNo;
            dummy[2] = 14;
            dummy[3] = 0x00;
            dummy[4] = 0x00;
            dummy[5] = CommandMode;
            dummy[6] = CommandKind;
            dummy[7] = 0xFF;                //RESERVE(FFFF)
            dummy[8] = 0xFF;
            dummy[9] = isMakerMode ? (byte)1 : (byte)0;
            // Bytes 9 and 10 mirror the two request bytes, and the incidental fields follow from
            // byte 11.
            dummy[10] = (byte)this.historyNo;

            var index = 11;

            Random random = new Random();
            for (int i = 0; i < indexList.Length; i++)
            {

                if (indexList[i] == 2)
                {
                    // The range keeps each simulated 2-byte value non-negative, from 0 to 32766.
                    var value = BitConverter.GetBytes((short)random.Next(0, 32767));
                    for (int j = 0; j < value.Length; j++)
                    {
                        dummy[index + j] = value[j];
                    }

                    index = index + value.Length;
                }
                else if (indexList[i] == 4)
                {
                    var value = BitConverter.GetBytes(random.Next());
                    for (int j = 0; j < value.Length; j++)
                    {
                        dummy[index + j] = value[j];
                    }

                    index = index + value.Length;
                }
            }

            // A zero device timestamp leaves bytes 91 to 98 at zero.
            if (device.Timestamp != 0)
            {
                var now = DateTimeHelper.ConvertDateTimeToTimeStampA7Format(DateTime.Now);
                // Elapsed time since the device timestamp, clamped to 0 when the current time is
                // earlier. BitConverter writes it in host byte order.
                var timestamp = BitConverter.GetBytes(now < device.Timestamp ? 0 : now - device.Timestamp);

                for (int i = 0; i < 8; i++)
                {
                    dummy[91 + i] = timestamp[i];
                }
            }

            return dummy;
            
        }
    }
}
