/*
 * Holds a name, an integer value and its unit for a connection error entry.
 */
namespace SampleProject.Model.TroubleShooting
{
    public class ConnectionErrorInfo
    {
        public string Name { get; set; }
        public int Value { get; set; }
        public string Unit { get; set; }
    }
}
