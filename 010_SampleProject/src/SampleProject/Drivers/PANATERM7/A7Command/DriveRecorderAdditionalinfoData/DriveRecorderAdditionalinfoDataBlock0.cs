namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block0.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock0 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// A single 256-byte field. Every additional-info block totals 256 bytes.
        /// </summary>
        private static readonly int[] DataSizeList = new int[] { 256 };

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
