/*
 * Holds one snapshot of a controller's signal state: a control mode byte, its status byte, and
 * seven boolean arrays of 32 entries each for physical, logical, extended logical and warning
 * signals. The default constructor leaves every flag false and both bytes zero. The copy
 * constructor duplicates a snapshot element by element, so the new instance owns separate arrays
 * and later changes to the source's arrays do not show through.
 */
namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// 論理信号
    /// </summary>
    public class ExtendLogicalSignals
    {
        /// <summary>拡張物理入力信号最大数</summary>
        public const int ExtendedPhysicalInputSignals = 32;
        /// <summary>拡張物理出力信号最大数</summary>
        public const int ExtendedPhysicalOutputSignals = 32;
        /// <summary>論理入力信号最大数</summary>
        public const int LogicalInputSignals = 32;
        /// <summary>論理出力信号最大数</summary>
        public const int LogicalOutputSignals = 32;
        /// <summary>拡張論理入力信号最大数</summary>
        public const int ExtendedLogicalInputSignals = 32;
        /// <summary>拡張論理出力信号最大数</summary>
        public const int ExtendedLogicalOutputSignals = 32;
        /// <summary>警告信号最大数</summary>
        public const int ExtendedWarningSignals = 32;

        /// <summary>拡張物理入力信号</summary>
        public bool[] PhysicalInputSignal { get; set; } = new bool[ExtendedPhysicalInputSignals];
        /// <summary>拡張物理出力信号</summary>
        public bool[] PhysicalOutputSignal { get; set; } = new bool[ExtendedPhysicalOutputSignals];
        /// <summary>論理入力信号</summary>
        public bool[] LogicalInputSignal { get; set; } = new bool[LogicalInputSignals];
        /// <summary>論理出力信号</summary>
        public bool[] LogicalOutputSignal { get; set; } = new bool[LogicalOutputSignals];
        /// <summary>拡張論理入力信号</summary>
        public bool[] ExtendedLogicalInputSignal { get; set; } = new bool[ExtendedLogicalInputSignals];
        /// <summary>拡張論理出力信号</summary>
        public bool[] ExtendedLogicalOutputSignal { get; set; } = new bool[ExtendedLogicalOutputSignals];
        /// <summary>警告信号</summary>
        public bool[] WarningSignal { get; set; } = new bool[ExtendedWarningSignals];

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ExtendLogicalSignals()
        { }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src">コピー元のインスタンス</param>
        public ExtendLogicalSignals(ExtendLogicalSignals src)
        {
            // A null src throws NullReferenceException here, before any array is touched.
            this.Mode = src.Mode;
            this.Status = src.Status;

            // Each loop runs to the length of this instance's own array, which is freshly
            // allocated at the constant size of 32. Every source array must therefore have at
            // least 32 entries. A source array replaced through the public setter by a shorter one
            // throws IndexOutOfRangeException, and extra entries in a longer one are ignored.
            for (int i = 0; i < this.PhysicalInputSignal.Length; i++)
            {
                // Copying values into the existing array, rather than assigning src's array
                // reference, is what keeps the two snapshots independent.
                this.PhysicalInputSignal[i] = src.PhysicalInputSignal[i];
            }
            for (int i = 0; i < this.PhysicalOutputSignal.Length; i++)
            {
                this.PhysicalOutputSignal[i] = src.PhysicalOutputSignal[i];
            }
            for (int i = 0; i < this.LogicalInputSignal.Length; i++)
            {
                this.LogicalInputSignal[i] = src.LogicalInputSignal[i];
            }
            for (int i = 0; i < this.LogicalOutputSignal.Length; i++)
            {
                this.LogicalOutputSignal[i] = src.LogicalOutputSignal[i];
            }
            for (int i = 0; i < this.ExtendedLogicalInputSignal.Length; i++)
            {
                this.ExtendedLogicalInputSignal[i] = src.ExtendedLogicalInputSignal[i];
            }
            for (int i = 0; i < this.ExtendedLogicalOutputSignal.Length; i++)
            {
                this.ExtendedLogicalOutputSignal[i] = src.ExtendedLogicalOutputSignal[i];
            }
            for (int i = 0; i < this.WarningSignal.Length; i++)
            {
                this.WarningSignal[i] = src.WarningSignal[i];
            }
        }

        /// <summary>制御モード</summary>
        public byte Mode { get; set; }

        /// <summary>制御モードステータス</summary>
        public byte Status { get; set; }
    }
}
