namespace SampleProject.Model.TroubleShooting
{
    /// <summary>
    /// One safety check error, as a number and an item name.
    /// </summary>
    public class SafetyCheckErrorInfo
    {
        public int No { get; set; }
        public string Item { get; set; }
    }
}
