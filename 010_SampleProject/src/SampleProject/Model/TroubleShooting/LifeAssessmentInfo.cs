/*
 * Holds a named life-assessment value, both as a number and as text, with its unit.
 */
namespace SampleProject.Model.TroubleShooting
{
    public class LifeAssessmentInfo
    {
        public string Name { get; set; }

        public double Value { get; set; }
        
        public string StringValue { get; set; }

        public string Unit { get; set; }
    }
}
