using System;
using System.Collections.Generic;

namespace SampleProject.Drivers.PANATERM7.A7Command.DriveRecorderAdditionalinfoData
{
    /// <summary>
    /// Drive recorder additional information block2.
    /// </summary>
    public class DriveRecorderAdditionalinfoDataBlock2 : IDriveRecorderAdditionalinfoData
    {
        /// <summary>
        /// Nine fields summing to 256. The sixth field (82 bytes) is the parameter area and must
        /// equal the sum of ParamDataSizeList.
        /// </summary>
        private static readonly int[] DataSizeList = new int[] { 12, 10, 6, 8, 6, 82, 4, 1, 127 };
        /// <summary>
        /// Widths of the 27 parameters, paired by position with ParamIdList. Both lists must keep
        /// the same length, and these widths must total 82.
        /// </summary>
        private static readonly int[] ParamDataSizeList = new int[] { 4, 4, 4, 4, 4, 4, 2, 2, 2, 2, 2, 4, 2, 2, 4, 2, 2, 4, 2, 2, 4, 2, 4, 4, 4, 4, 2 };
        /// <summary>
        /// These are the dictionary keys for the parameters, so they must be unique or Add throws.
        /// </summary>
        private static readonly int[] ParamIdList = new int[] { 11001000, 11002000, 11003000, 11004000, 11005000, 11006000, 11007000, 11008000, 11009000, 11010000, 11011000, 11012000, 11013000, 11014000, 11015000, 11016000, 11017000, 11018000, 11019000, 11020000, 11021000, 11022000, 11023000, 11024000, 11025000, 11026000, 11027000 };
    
        /// <summary>
        /// Gets the motor model code.
        /// </summary>
        public byte[] MotorModelCode { get; private set; }

        /// <summary>
        /// Gets the motor serial number.
        /// </summary>
        public byte[] MotorSerialNumber { get; private set; }

        /// <summary>
        /// Gets the trigger total poer on time.
        /// </summary>
        public byte[] TriggerTotalPowerOnTime { get; private set; }
        
        /// <summary>
        /// Gets the trigger time stamp.
        /// </summary>
        public ulong TriggerTimeStamp { get; private set; }
 
        /// <summary>
        /// Gets the alarm clear total power on time.
        /// </summary>
        public byte[] AlarmCleareTotalPowerOnTime { get; private set; }
       
        /// <summary>
        /// Dirve recorder parameters.
        /// </summary>
        public Dictionary<int, long> DriveRecorderParameters { get; private set; }

        /// <summary>
        /// Gets the flash write time.
        /// </summary>
        public uint FlashWriteTime { get; private set; }

        /// <summary>
        /// Gets the user mode display flag.
        /// </summary>
        public bool UserModeDisplayFlag { get; private set; }

        /// <summary>
        /// Gets a value indicating whether reaches the limit of write.
        /// </summary>
        public bool IsWriteLimitReached
        {
            get
            {
                // Only the all-ones value 0xFFFFFFFF counts as reaching the limit.
                return FlashWriteTime == uint.MaxValue;
            }
        }
        
        /// <summary>
        /// Gets the reserve.
        /// </summary>
        public byte[] Reserve { get; private set; }

        /// <summary>
        /// Get the data size list.
        /// </summary>
        /// <returns>Data size list.</returns>
        public int[] GetDataSizeList()
        {
            return DataSizeList;
        }

        /// <summary>
        /// Get the parameter data size list.
        /// </summary>
        /// <returns>Data size list.</returns>
        public int[] GetParamDataSizeList()
        {
            return ParamDataSizeList;
        }

        /// <summary>
        /// Get the parameter ID list.
        /// </summary>
        /// <returns>Data size list.</returns>
        public int[] GetParamIdList()
        {
            return ParamIdList;
        }

        /// <summary>
        /// Set data.
        /// </summary>
        /// <param name="data">Recieved data.</param>
        /// <param name="index">Index of Recieved data.</param>
        public void SetData(byte[] data, int index)
        {
            // Fields are read in DataSizeList order, with index as the running offset. The data
            // must contain at least 256 bytes from the starting index, or a copy or conversion
            // throws.
            this.MotorModelCode = new byte[DataSizeList[0]];
            Array.Copy(data, index, this.MotorModelCode, 0, DataSizeList[0]);
            index += DataSizeList[0];

            this.MotorSerialNumber = new byte[DataSizeList[1]];
            Array.Copy(data, index, this.MotorSerialNumber, 0, DataSizeList[1]);
            index += DataSizeList[1];

            this.TriggerTotalPowerOnTime = new byte[DataSizeList[2]];
            Array.Copy(data, index, this.TriggerTotalPowerOnTime, 0, DataSizeList[2]);
            index += DataSizeList[2];

            // Read as an 8-byte UInt64 in BitConverter order, matching the width DataSizeList[3].
            this.TriggerTimeStamp = BitConverter.ToUInt64(data, index);
            index += DataSizeList[3];

            this.AlarmCleareTotalPowerOnTime = new byte[DataSizeList[4]];
            Array.Copy(data, index, this.AlarmCleareTotalPowerOnTime, 0, DataSizeList[4]);
            index += DataSizeList[4];

            // A new dictionary is created on each call, so decoding again cannot fail on duplicate
            // keys.
            this.DriveRecorderParameters = new Dictionary<int, long>();
            for (int i = 0; i < ParamDataSizeList.Length; ++i)
            {
                if (ParamDataSizeList[i] == 2)
                {
                    var value = BitConverter.ToInt16(data, index);
                    this.DriveRecorderParameters.Add(
                        ParamIdList[i],
                        value);
                }
                else if (ParamDataSizeList[i] == 4)
                {
                    var value = BitConverter.ToInt32(data, index);
                    this.DriveRecorderParameters.Add(
                        ParamIdList[i],
                        value);
                }

                // Every current width is 2 or 4. Any other width would be skipped without adding
                // an entry.
                index += ParamDataSizeList[i];
            }

            // The parameters total 82 bytes, so index now sits at the start of field 6.
            this.FlashWriteTime = BitConverter.ToUInt32(data, index);
            index += DataSizeList[6];

            // Only a byte value of exactly 1 counts as true. Any other value, including other
            // nonzero values, is false.
            this.UserModeDisplayFlag = data[index] == 1;
            index += DataSizeList[7];

            this.Reserve = new byte[DataSizeList[8]];
            Array.Copy(data, index, this.Reserve, 0, DataSizeList[8]);
        }
    }
}
