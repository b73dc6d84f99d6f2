namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block1.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock1 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// A 4-byte field followed by 252 bytes, giving the common block length of 256.
        /// </summary>
        private static readonly int[] DataSizeList = new int[] { 4, 252 };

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
        }
        #endregion
    }
}
