/*
 * Describes one parameter by Assort and No, with a name, a unit, and one value per axis, read
 * through Axis1Value and Axis2Value.
 */
namespace Gantry.Model
{
    public class ParametersConfig
    {
        public ParametersConfig() { }
        public int Assort { get; set; }
        public int No { get; set; }
        public string Name { get; set; }
        public int[] Values { get; set; } = new int[2];
        public string Unit { get; set; }
        public int Axis1Value { get => Values[0]; }
        public int Axis2Value { get => Values[1]; }

    }
}
