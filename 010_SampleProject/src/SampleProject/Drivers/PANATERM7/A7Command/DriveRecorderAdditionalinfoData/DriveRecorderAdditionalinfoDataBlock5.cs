namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block5.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock5 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// A single 256-byte field, copied as a whole.
        /// </summary>
        private static readonly int[] DataSizeList = new int[] { 256 };

        /// <summary>
        /// Gets the encoder additionalinfo.
        /// </summary>
        public byte[] EncoderAdditionalinfo { get; private set; } = new byte[DataSizeList[0]];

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
            // Overwrites the same preallocated array on every call. It throws if fewer than 256
            // bytes remain after index.
            System.Array.Copy(data, index, EncoderAdditionalinfo, 0, DataSizeList[0]);
        }
        #endregion
    }
}
