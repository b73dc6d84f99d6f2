namespace MotorAutoSetup.Model
{
    /// <summary>
    /// One sample of the current-response wave: its 1-based address and one value per channel
    /// (column 0: real current, column 1: command current).
    /// </summary>
    public class MeasurementData
    {
        public MeasurementData(int address, int value)
        {
            this.Address = address;
            this.Values[0] = value;
        }

        public int Address { get; set; }
        public int[] Values { get; set; } = new int[2];
    }
}
