/*
 * Edits a watch-and-jump block, made up of a first watched block and a count, a wait condition, a
 * time value with a unit, and a jump target, all held in Arg fields of the selected item. Block
 * positions are stored as byte indexes into BlockItemsSelections.Instance.Blocks and shown as that
 * list's strings. Two static checks validate the watched range and the jump target against
 * BlockEditorManager.Instance.Params.Blocks. Their results feed both the error texts shown here
 * and GetWarning for the block list. Two commands raise MoveToBlock with the watched start index
 * or the jump index, and UpdateBlockItem must set currentItem before any property or command is
 * used.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting70h : PageVMBase
    {
        #region BlockItem
        /// <summary>
        /// Carries a block index. Only the two commands raise it, and it does nothing when no
        /// handler has subscribed.
        /// </summary>
        public event Action<int> MoveToBlock = null;
        private BlockItem currentItem;

        /// <summary>
        /// Creates the commands once, bound to the methods at the end of the class.
        /// </summary>
        public BlockSetting70h()
        {
            MoveToFirstBlockCommand = new DelegateCommand(MoveToFirstBlockCommandExec);
            MoveToJumpBlockCommand = new DelegateCommand(MoveToJumpBlockCommandExec);
        }
        public DelegateCommand MoveToFirstBlockCommand { get; private set; }
        public DelegateCommand MoveToJumpBlockCommand { get; private set; }

        #endregion

        #region 制御

        #region 処理をとばす

        /// <summary>
        /// True when Arg5_H is 0, and any nonzero value reads as false. The setter stores 0 or 1.
        /// </summary>
        public bool StopThisBlock
        {
            get
            {
                if (currentItem.Block.Arg5_H == 0)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                if (value)
                {
                    currentItem.Block.Arg5_H = 0;
                }
                else
                {
                    currentItem.Block.Arg5_H = 1;
                }
                currentItem.ParameterChanged();
                OnPropertyChanged(() => StopThisBlock);
            }
        }
        #endregion

        #region 条件
        /// <summary>
        /// Offers only WaitTrue, though ConditionType casts whatever byte Arg5_L holds.
        /// </summary>
        public List<ConditionTypes> ConditionItems
        {
            get => new List<ConditionTypes>
            {
                ConditionTypes.WaitTrue,
            };
        }

        public ConditionTypes ConditionType
        {
            get
            {
                return (ConditionTypes)currentItem.Block.Arg5_L;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_L = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => ConditionType);
            }
        }
        #endregion

        #region 監視先頭ブロック
        /// <summary>
        /// Index i of this list names block i. FirstBlock and JumpTo convert between these strings
        /// and the stored byte indexes.
        /// </summary>
        public List<string> BlockItems => BlockItemsSelections.Instance.Blocks;

        public string FirstBlock
        {
            get
            {
                // The list indexer throws if Arg6 is not a valid index into BlockItems.
                return BlockItems[currentItem.Block.Arg6];
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                // The chosen string must be in BlockItems. Otherwise IndexOf returns -1 and
                // Convert.ToUInt16 throws OverflowException. If strings are duplicated, the index
                // of the first match is stored.
                currentItem.Block.Arg6 = (byte)Convert.ToUInt16(BlockItems.IndexOf(value));
                currentItem.ParameterChanged();
                OnPropertyChanged(() => FirstBlock);
                // The range check reads Arg6, so its message is raised here too.
                OnPropertyChanged(() => BlockCountError);
            }
        }

        #endregion

        #region 監視個数 ～8個
        public List<BlockCountsTo8> BlockCountTo8Items => Enum.GetValues(typeof(BlockCountsTo8)).Cast<BlockCountsTo8>().ToList();
        public BlockCountsTo8 BlockCountTo8
        {
            get
            {
                return (BlockCountsTo8)currentItem.Block.Arg1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => BlockCountTo8);
                // The range check also reads the count in Arg1.
                OnPropertyChanged(() => BlockCountError);
            }
        }
        public string BlockCountError
        {
            get
            {
                return GetBlockWarningString(currentItem);
            }
        }
        #endregion

        #region 時間
        public int TimeValue
        {
            get
            {
                return Convert.ToInt32(currentItem.Block.Arg7_Byte1);
            }
            set
            {
                // Compares after the byte cast, which keeps only the low 8 bits, so 300 is
                // compared and stored as 44.
                if (currentItem.Block.Arg7_Byte1 == (byte)value)
                {
                    return;
                }
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte1 = (byte)value;
                OnPropertyChanged(() => TimeValue);
                OnPropertyChanged(() => ActualTimeValue);
            }
        }

        public string ActualTimeValue
        {
            get
            {
                // The multiplier is parameter (60, 60 + TimeUint's numeric value), with 0 treated
                // as 1. Example: TimeValue 50 and a TimeUint of numeric value 1 with parameter
                // (60, 61) holding 100 gives "5000" plus the millisecond unit.
                int unit = BlockEditorManager.Instance.Params.GetParameterValue(60, 60 + (int)TimeUint);
                unit = unit == 0 ? 1 : unit;

                return $"{TimeValue * unit} {Resources.MillisecondUnit}";
            }
        }

        #endregion

        #region 時間単位
        public List<TimeUints> TimeUintItems => Enum.GetValues(typeof(TimeUints)).Cast<TimeUints>().ToList();
        public TimeUints TimeUint
        {
            get
            {
                // The unit sits in a bit field of Arg7, which also holds TimeValue in Byte1 and
                // the jump index in Byte2.
                return (TimeUints)currentItem.Block.Arg7_Byte3_Bit3_2;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte3_Bit3_2 = (byte)value;
                OnPropertyChanged(() => TimeUint);
                // ActualTimeValue depends on the unit, so it is raised here as well.
                OnPropertyChanged(() => ActualTimeValue);
            }
        }
        #endregion

        #endregion

        #region ジャンプ先ブロック
        public string JumpTo
        {
            get
            {
                return BlockItems[currentItem.Block.Arg7_Byte2];
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                // Same rule as FirstBlock: the string must be in BlockItems.
                currentItem.Block.Arg7_Byte2 = (byte)Convert.ToUInt16(BlockItems.IndexOf(value));
                currentItem.ParameterChanged();
                OnPropertyChanged(() => JumpTo);
                OnPropertyChanged(() => JumpToError);
            }
        }

        public string JumpToError
        {
            get
            {
                return GetJumpWarningString(currentItem);
            }
        }
        #endregion

        #region ブロックリスト用パラメータ

        public static string GetParam1(BlockItem item)
        {
            return string.Empty;
        }

        public static string GetParam2(BlockItem item)
        {
            return string.Empty;
        }

        public static string GetParam3(BlockItem item)
        {
            return string.Empty;
        }

        public static string GetParam4(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// True when either check returns a message.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            return GetJumpWarningString(item) != string.Empty || GetBlockWarningString(item) != string.Empty;
        }

        #endregion

        #region 可否判定

        /// <summary>
        /// Checks the watched range from Arg6 up to, but not including, Arg6 + Arg1. A count of 0
        /// watches nothing and returns empty.
        /// </summary>
        public static string GetBlockWarningString(BlockItem item)
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            var first = item.Block.Arg6;
            var count = item.Block.Arg1;

            // Example with 10 blocks: first 8 and count 3 gives 11 > 10, so the overflow message
            // is returned.
            if (first + count > blocks.Count)
            {
                return Resources.MsgErrorWatchBlockOverflow;
            }

            // Keeps each block whose index i satisfies first <= i < first + count. First 2 with
            // count 3 keeps indexes 2, 3 and 4, and any WaitT, WaitS, WaitH or If among them
            // yields the invalid message.
            var blocksWatched = blocks.Where((v, i) => first <= i && i < (first + count));
            var error = blocksWatched.Any(v =>
            {
                switch (v.Code)
                {
                    case (int)BlockItem.BlockFunctionTypes.WaitT:
                    case (int)BlockItem.BlockFunctionTypes.WaitS:
                    case (int)BlockItem.BlockFunctionTypes.WaitH:
                    case (int)BlockItem.BlockFunctionTypes.If:
                        return true;
                }

                return false;
            });
            if (error)
            {
                return Resources.MsgErrorWatchBlockInvalid;
            }

            return string.Empty;
        }

        public static string GetJumpWarningString(BlockItem item)
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            var jump = item.Block.Arg7_Byte2;

            // The allowed codes depend on BlockEditorManager.Instance.BlockVersion. A code outside
            // that set fails first, and End, Else and If fail even when they are supported.
            var supportedBlocks = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
            // blocks[jump] is indexed directly, so Arg7_Byte2 must be below blocks.Count.
            if (!supportedBlocks.Any(b => blocks[jump].Code == (byte)b))
            {
                return Resources.MsgErrorJumpBlockInvalid;
            }
            if (blocks[jump].Code == (int)BlockItem.BlockFunctionTypes.End ||
                blocks[jump].Code == (int)BlockItem.BlockFunctionTypes.Else ||
                blocks[jump].Code == (int)BlockItem.BlockFunctionTypes.If)
            {
                return Resources.MsgErrorJumpBlockInvalid;
            }

            // An empty string means valid, which is what GetWarning and JumpToError test for.
            return string.Empty;
        }

        #endregion

        #region ブロックリスト用ラベル

        public static string GetParamTitle1()
        {
            return string.Empty;
        }

        public static string GetParamTitle2()
        {
            return string.Empty;
        }

        public static string GetParamTitle3()
        {
            return string.Empty;
        }

        public static string GetParamTitle4()
        {
            return string.Empty;
        }

        #endregion

        #region 初期化処理

        /// <summary>
        /// Sets the item first and then refreshes every binding, including both error texts.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;

            RaiseAllPropertyChanged();
        }

        #endregion

        #region 変更イベント
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        #endregion

        #region コマンド
        /// <summary>
        /// Raises the watched start index from Arg6, or nothing if no handler is attached.
        /// </summary>
        public void MoveToFirstBlockCommandExec()
        {
            MoveToBlock?.Invoke(currentItem.Block.Arg6);
        }
        /// <summary>
        /// Raises the jump index from Arg7_Byte2, so a subscriber can move to that block.
        /// </summary>
        public void MoveToJumpBlockCommandExec()
        {
            MoveToBlock?.Invoke(currentItem.Block.Arg7_Byte2);
        }
        #endregion
    }
}
