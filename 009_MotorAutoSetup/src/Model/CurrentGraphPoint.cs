/*
 * Stores one sample of a current graph series as a time and value pair.
 */
namespace MotorAutoSetup.Model
{
    public class CurrentGraphPoint
    {
        public CurrentGraphPoint(double time, double value)
        {
            this.Time = time;
            this.Value = value;
        }

        public double Time { get; set; }

        public double Value { get; set; }
    }
}
