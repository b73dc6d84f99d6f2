namespace SampleProject.Utility
{
    /// <summary>
    /// MARKUPEXTENSION トゥルーフォールス HELPERクラス.
    /// </summary>
    public static class BooleanHelper
    {
        /// <summary>
        /// False値.
        /// </summary>
        public static bool False
        {
            get { return false; }
        }

        /// <summary>
        /// True値.
        /// </summary>
        public static bool True
        {
            get { return true; }
        }
    }
}
