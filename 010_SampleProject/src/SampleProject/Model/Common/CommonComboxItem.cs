/*
 * Pairs an integer value with a text label for one list entry.
 */
namespace SampleProject.Model.Common
{
    public class CommonComboxItem
    {
        public int Value { get; set; }
        public string Label { get; set; }
    }
}
