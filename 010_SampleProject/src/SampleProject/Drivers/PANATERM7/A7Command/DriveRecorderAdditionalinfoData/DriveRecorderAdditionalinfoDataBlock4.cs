using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block4.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock4 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// Incidental informations.
        /// </summary>
        public List<long> IncidentalInformations { get; private set; } = new List<long>();

        /// <summary>
        /// Gets a value indicating whether success is.
        /// </summary>
        public bool IsSuccess { get; private set; }

        /// <summary>
        /// Six 4-byte items, 230 reserved bytes and a 2-byte result: 24 + 230 + 2 = 256.
        /// </summary>
        private static readonly int[] DataSizeList = Enumerable.Repeat(4, 6).Concat(new int[] { 230, 2 }).ToArray();

        #region interface implements.
        /// <summary>
        /// Get the data size list.
        /// </summary>
        /// <returns>Data size list.</returns>
        public int[] GetDataSizeList()
        {
            return DataSizeList;
        }

        /// <summary>
        /// Set data.
        /// </summary>
        /// <param name="data">Recieved data.</param>
        /// <param name="index">Index of Recieved data.</param>
        public void SetData(byte[] data, int index)
        {
            // Reads six Int32 values at offsets index, index+4, and so on up to index+20.
            for (int i = 0; i < 4 * 6; i += 4)
            {
                var value = BitConverter.ToInt32(data, index + i);
                this.IncidentalInformations.Add(value);
            }

            // The result word sits at offset 24 + 230 = 254 from the block start. Only 0 means
            // success.
            var result = BitConverter.ToUInt16(data, index + 4 * 6 + 230);
            this.IsSuccess = (result == 0x00);
        }
        #endregion
    }
}
