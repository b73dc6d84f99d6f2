using System;

namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block6.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock6 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// 224 bytes of encoder data, 30 reserved bytes and a 2-byte result, totalling 256.
        /// </summary>
        private static readonly int[] DataSizeList = new int[] { 224, 30, 2 };
        
        /// <summary>
        /// Gets the encoder additionalinfo.
        /// </summary>
        public byte[] EncoderAdditionalinfo { get; private set; } = new byte[DataSizeList[0]];

        /// <summary>
        /// Gets the reserve data.
        /// </summary>
        public byte[] ReserveData { get; private set; } = new byte[DataSizeList[1]];

        /// <summary>
        /// Gets a value indicating whether success is.
        /// </summary>
        public bool IsSuccess { get; private set; }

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
            // Both arrays are preallocated to their field sizes and are overwritten in place on
            // every call.
            Array.Copy(data, index, EncoderAdditionalinfo, 0, DataSizeList[0]);
            index += DataSizeList[0];

            Array.Copy(data, index, ReserveData, 0, DataSizeList[1]);
            index += DataSizeList[1];

            // The result word is at offset 224 + 30 = 254 from the block start. Only 0 means
            // success.
            var result = BitConverter.ToUInt16(data, index);
            IsSuccess = (result == 0x00);
        }
        #endregion
    }
}
