/*
 * Holds a parameter ID with its integer Min and Max bounds.
 */
namespace SampleProject.Model.Entity.BlockEditor
{
    public class BlockParamEntity
    {
        public int ParameterId { get; set; }

        public int Min { get; set; }

        public int Max { get; set; }
    }
}
