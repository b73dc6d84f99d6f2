/*
 * Describes a life-assessment item by id, name, size, scaling factor and unit.
 */
namespace SampleProject.Model.TroubleShooting
{
    public class LifeAssessmentItem
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public int Size { get; set; }
        public double Scaling { get; set; }
        public string Unit { get; set; }
    }
}
