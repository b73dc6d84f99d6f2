namespace MotorAutoSetup.Model
{
    /// <summary>
    /// One received FFT sample: its 1-based index, the raw value, and the input and output
    /// components that ExecFFT stores for it.
    /// </summary>
    public class FFTData
    {
        public FFTData(int index, double data)
        {
            this.Index = index;
            this.Data = data;
        }

        public int Index { get; set; }
        public double Data { get; set; }
        public double Input { get; set; }
        public double Output { get; set; }
    }
}
