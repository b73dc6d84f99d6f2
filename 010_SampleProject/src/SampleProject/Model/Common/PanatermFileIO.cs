/*
 * Holds fixed values for file handling: an in-memory data limit, an error code for a full disk, a
 * temporary record size, and lists of variable numbers to save.
 */
namespace SampleProject.Model.Common
{
    public class PanatermFileIO
    {
        public const int OnMemoryDataMax = 100;

        /// <summary>
        /// The unchecked cast is needed because the hex literal exceeds int.MaxValue. It keeps the
        /// bit pattern as a negative int.
        /// </summary>
        public const int ErrCodeOutOfDiskSpace = unchecked((int)0x80070070);

        public static long TemporaryRecordSize
        {
            get
            {
                return 374;
            }
        }

        // 4bitX24点を保存
        public static readonly int[] SaveCommand2FVars = new int[] { 0, 16, 8, 13, 6, 7, 12, 9, 10, 17, 18, 19, 20, 4, 5, 11, 14, 15, 21, 22, 42, 43, 44, 45 };

        public const int WarningCommand2FVarNo = 21;

        /// <summary>
        /// This list is the save list without its last three entries, 43, 44 and 45.
        /// </summary>
        public static readonly int[] NonPressureVersionCommand2FVars = new int[] { 0, 16, 8, 13, 6, 7, 12, 9, 10, 17, 18, 19, 20, 4, 5, 11, 14, 15, 21, 22, 42 };

        public PanatermFileIO()
        {
        }
    }
}
