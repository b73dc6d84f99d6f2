/*
 * Backs the settings page of one block type. Each bindable property reads or writes a field of the
 * selected item's Block, and the setters that write the Block record the item with UndoManager
 * before changing it, then raise change notifications, most also calling the item's
 * ParameterChanged. The static methods need only a BlockItem: they build the condition text and
 * the two warning messages, and GetWarning combines those warnings. UpdateBlockItem must run
 * before any Block-backed property is read, and it also derives TimeEnabled from the stored
 * condition type. The two commands only raise MoveToBlock with a stored block index.
 */
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting71h : PageVMBase
    {
        /// <summary>
        /// Carries a block index: Arg6 from MoveToFirstBlockCommand or Arg2_4 from
        /// MoveToJumpBlockCommand; with no handler attached the commands do nothing.
        /// </summary>
        public event Action<int> MoveToBlock;

        public BlockSetting71h()
        {
            MoveToFirstBlockCommand = new DelegateCommand(MoveToFirstBlockCommandExec);
            MoveToJumpBlockCommand = new DelegateCommand(MoveToJumpBlockCommandExec);
        }

        /// <summary>
        /// Item whose Block this page edits; it stays null until UpdateBlockItem assigns it, so the
        /// Block-backed properties cannot be read before that.
        /// </summary>
        BlockItem currentItem;

        // Commands
        public DelegateCommand MoveToFirstBlockCommand { get; private set; }
        public DelegateCommand MoveToJumpBlockCommand { get; private set; }
        public bool StopThisBlock
        {
            // True only when Arg5_H holds the Judgment value. The setter writes either Judgment or
            // WaitTrue, so any other stored value reads as false and is replaced on the next
            // write. ConditionType uses Arg5_L, a different field.
            get
            {
                if (currentItem.Block.Arg5_H == (byte)ConditionTypes.Judgment)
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
                if (value == true)
                {
                    currentItem.Block.Arg5_H = (byte)ConditionTypes.Judgment;
                }
                else
                {
                    currentItem.Block.Arg5_H = (byte)ConditionTypes.WaitTrue;
                }
                currentItem.ParameterChanged();
                OnPropertyChanged(() => StopThisBlock);
            }
        }

        // ConditionType
        public List<ConditionTypes> ConditionItems { get => Enum.GetValues(typeof(ConditionTypes)).Cast<ConditionTypes>().ToList(); }
        public ConditionTypes ConditionType
        {
            get { return (ConditionTypes)currentItem.Block.Arg5_L; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                var curType = (ConditionTypes)currentItem.Block.Arg5_L;

                if (curType == value)
                {
                    return; // 同じならなにもしない
                }

                // Judgment has no wait time, so TimeValue is cleared through its own setter, which
                // adds an undo entry only if the byte changes, and the time input is disabled; any
                // other type enables it again.
                if (value == ConditionTypes.Judgment)
                {
                    TimeValue = 0;
                    TimeEnabled = false;
                }
                else
                {
                    TimeEnabled = true;
                }
                // The new type is stored only after the time fields are adjusted; the three
                // notifications let the view reread the type, the cleared time and its enabled
                // state.
                currentItem.Block.Arg5_L = (byte)value;
                OnPropertyChanged(() => ConditionType);
                OnPropertyChanged(() => TimeValue);
                OnPropertyChanged(() => TimeEnabled);
                currentItem.ParameterChanged();
            }
        }

        // 開始ブロック
        public List<string> BlockItems { get => BlockItemsSelections.Instance.Blocks; }
        public string FirstBlock
        {
            // Arg6 indexes the display list directly, with no range check here.
            get { return BlockItems[currentItem.Block.Arg6]; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                // IndexOf gives the position in BlockItems. A string not in the list yields -1,
                // and Convert.ToUInt16 throws an OverflowException before Arg6 is changed.
                currentItem.Block.Arg6 = (byte)Convert.ToUInt16(BlockItems.IndexOf(value));
                currentItem.ParameterChanged();
                OnPropertyChanged(() => FirstBlock);
                // The watched range starts at Arg6, so its error text is refreshed too.
                OnPropertyChanged(() => BlockCountError);
            }
        }

        // ブロック数
        public List<BlockCountsTo15> BlockCountTo15Items { get => Enum.GetValues(typeof(BlockCountsTo15)).Cast<BlockCountsTo15>().ToList(); }
        public BlockCountsTo15 BlockCountTo15
        {
            // Arg1 is the number of watched blocks counted from FirstBlock.
            get { return (BlockCountsTo15)currentItem.Block.Arg1; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => BlockCountTo15);
                OnPropertyChanged(() => BlockCountError);
            }
        }
        /// <summary>
        /// Empty when the range passes GetBlockWarningString, otherwise its first message.
        /// </summary>
        public string BlockCountError
        {
            get
            {
                return GetBlockWarningString(currentItem);
            }
        }

        // 時間値
        public int TimeValue
        {
            get { return Convert.ToInt32(currentItem.Block.Arg7_Byte0); }

            set
            {
                // The block keeps a single byte. In the default unchecked context only the low 8
                // bits of value are kept, so 300 is stored and compared as 44. An unchanged byte
                // returns early without an undo entry.
                if (currentItem.Block.Arg7_Byte0 == (byte)value)
                {
                    return;
                }

                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0 = (byte)value;
                OnPropertyChanged(() => TimeValue);
                OnPropertyChanged(() => ActualTimeValue);
            }
        }

        public string ActualTimeValue
        {
            get
            {
                // The multiplier is the parameter entry (60, 60 + TimeUint), so each time unit has
                // its own entry, and a zero entry counts as 1. Example: TimeValue 5 with a ratio
                // of 10 gives "50" followed by the millisecond unit text.
                var ratio = BlockEditorManager.Instance.Params.GetParameterValue(60, 60 + (int)TimeUint);
                ratio = ratio == 0 ? 1 : ratio;
                return (TimeValue * ratio).ToString() + " " + Resources.MillisecondUnit;
            }
        }

        public string TimeValueInformation
        {
            get
            {
                return Resources.TimeValueInformation;
            }
        }

        /// <summary>
        /// Not kept in the Block; it follows ConditionType, is set by that setter and is recomputed
        /// in UpdateBlockItem. It starts true.
        /// </summary>
        bool timeEnabled = true;
        public bool TimeEnabled
        {
            get
            {
                return timeEnabled;
            }

            set
            {
                timeEnabled = value;
                OnPropertyChanged(() => TimeEnabled);
            }
        }

        // 時間単位
        public List<TimeUints> TimeUintItems { get => Enum.GetValues(typeof(TimeUints)).Cast<TimeUints>().ToList(); }
        public TimeUints TimeUint
        {
            // The setter also notifies ActualTimeValue, because the ratio lookup depends on the
            // unit.
            get { return (TimeUints)currentItem.Block.Arg7_Byte3_Bit1_0; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte3_Bit1_0 = (byte)value;
                OnPropertyChanged(() => TimeUint);
                OnPropertyChanged(() => ActualTimeValue);
            }
        }

        public string JumpTo
        {
            // Works the same way as FirstBlock, but on Arg2_4; a change refreshes JumpToError.
            get { return BlockItems[currentItem.Block.Arg2_4]; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg2_4 = (byte)Convert.ToUInt16(BlockItems.IndexOf(value));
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

        /// <summary>
        /// Builds "(IF first to last)" over the watched range. Example: Arg6 3 and Arg1 4 give last
        /// index 6, while Arg6 0 and Arg1 0 give -1, which is outside the list and is printed as
        /// "-1 : " plus the invalid-name text. The first name is read from Arg6 with no range
        /// check.
        /// </summary>
        public static string GetConditionString(BlockItem item)
        {
            var firstItem = BlockItemsSelections.Instance.Blocks[item.Block.Arg6];
            var lastItem = item.Block.Arg6 + item.Block.Arg1 - 1 >= 0 && item.Block.Arg6 + item.Block.Arg1 - 1 < BlockItemsSelections.Instance.Blocks.Count ? BlockItemsSelections.Instance.Blocks[item.Block.Arg6 + item.Block.Arg1 - 1] : string.Format("{0} : {1}", item.Block.Arg6 + item.Block.Arg1 - 1, Resources.BlockItemNameInvalid);
            return "(IF " + firstItem + " to " + lastItem + ")";
        }

        /// <summary>
        /// This block type shows no extra parameters: the four GetParam methods and the four
        /// GetParamTitle methods all return an empty string.
        /// </summary>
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

        /// <summary>
        /// The jump check runs first, and || skips the block check once the jump check has found a
        /// problem; either message means a warning.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            return GetJumpWarningString(item) != string.Empty ||
                GetBlockWarningString(item) != string.Empty;
        }

        /// <summary>
        /// Runs three checks in order and returns the message of the first that fails: the watched
        /// range must fit in the block list, each block in it must be OnOffControlEx or CompareTo2,
        /// and the nested walk below must stay within its limits. Example of the first check: start
        /// 10 and count 5 with 12 blocks gives 15 &gt; 12, the overflow message.
        /// </summary>
        public static string GetBlockWarningString(BlockItem item)
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            var first = item.Block.Arg6;
            var count = item.Block.Arg1;

            // 範囲チェック
            if (first + count > blocks.Count)
            {
                return Resources.MsgErrorWatchBlockOverflow;
            }

            // 無効な機能が混じっていないか
            foreach (var v in blocks.Where((v, i) => (first <= i && i < first + count)))
            {
                switch (v.Code)
                {
                    case (byte)BlockItem.BlockFunctionTypes.OnOffControlEx:     // OnOff
                    case (byte)BlockItem.BlockFunctionTypes.CompareTo2:         // Compare
                        break;

                    default:
                        return Resources.MsgErrorWatchBlockInvalid;
                }
            }


            // 条件付き移行使用中なら、72h/73h数も注意が必要
            int block72hCount = 0;
            int block73hCount = 0;

            // validate is first declared as null so that the lambda can call itself.
            Func<Block, int> validate = null;
            validate = (block) =>
            {
                // block72hCount is raised before each recursive call, so the fifth CompareTo2
                // found anywhere in the nested ranges makes that call return -2. This limit also
                // ends the walk when ranges lead back to a block already visited.
                if (block72hCount >= 5)
                {
                    return -2; // 条件付き移行は５回まで
                }
                var blockStart = block.Arg6;
                var blockCount = block.Arg1;
                // 範囲チェック
                if (blockStart + blockCount > blocks.Count)
                {
                    return -1; // error
                }

                // Selects the blocks at positions blockStart through blockStart + blockCount - 1.
                var blt = blocks.Where((v, i) => (blockStart <= i && i < blockStart + blockCount));
                int ret = 0;
                foreach (var bl in blt)
                {
                    switch (bl.Code)
                    {
                        case (byte)BlockItem.BlockFunctionTypes.OnOffControlEx: // OnOff
                            // OnOff blocks are only counted; continue moves on to the next block
                            // in the range.
                            block73hCount++;
                            continue;

                        case (byte)BlockItem.BlockFunctionTypes.CompareTo2:     // Compare
                            block72hCount++;
                            // A nested CompareTo2 is checked through its own range. A result of 0
                            // keeps the scan going; any other result leaves the switch with that
                            // code.
                            ret = validate(bl);
                            if (ret == 0)
                            {
                                continue;
                            }
                            break;

                        default:    // 他の機能
                            ret = -1; // error
                            break;
                    }
                    // Only the paths that do not continue reach this break, so the first error
                    // code ends the scan at this level.
                    break;
                }
                // Runs after the loop at every level and replaces any ret, so once nine OnOff
                // blocks have been counted in total the result is -3, even if -1 or -2 was also
                // found.
                if (block73hCount >= 9)
                {
                    return -3; // 条件付き移行に含まれるブロックは９個まで
                }
                return ret;
            };

            // The item's own Block is the root of the walk; it is not counted, and only CompareTo2
            // blocks found inside ranges add to block72hCount.
            var result = validate(item.Block);
            switch (result)
            {
                case -1:
                    return Resources.MsgErrorWatchBlockInvalid;

                case -2:
                    return Resources.MsgErrorWatchBlockMaxCombination;

                case -3:
                    return Resources.MsgErrorWatchBlockMaxCondition;

                default:
                    break;
            }

            // 何もなければ文字列なし(正常)
            return string.Empty;
        }

        /// <summary>
        /// The target must lie inside the block list and have a code listed in SupportedBlocks for
        /// the current BlockVersion. The || stops before blocks[jump] is read when the index is
        /// past the end. The target is also rejected if its code is TeachingModeStart, CompareTo2,
        /// OnOffControlEx or CompareTo3.
        /// </summary>
        public static string GetJumpWarningString(BlockItem item)
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            var jump = item.Block.Arg2_4;
            var supportedBlocks = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];

            // 範囲チェック
            if (jump >= blocks.Count || !supportedBlocks.Any(b => blocks[jump].Code == (byte)b))
            {
                return Resources.MsgErrorJumpBlockInvalid;
            }
            // 飛び先条件のチェック
            switch (blocks[jump].Code)
            {
                case (byte)BlockItem.BlockFunctionTypes.TeachingModeStart:      // 送信機データモード受信開始
                case (byte)BlockItem.BlockFunctionTypes.CompareTo2:             // 条件コンパレータ×2チャンネル比較
                case (byte)BlockItem.BlockFunctionTypes.OnOffControlEx:         // OnOff
                case (byte)BlockItem.BlockFunctionTypes.CompareTo3:             // 条件コンパレータ×3チャンネル比較
                    return Resources.MsgErrorJumpBlockInvalid;

                default:
                    break;
            }

            // 何もなければ文字列なし(正常)
            return string.Empty;
        }

        /// <summary>
        /// currentItem is assigned first because ConditionType reads through it. TimeEnabled is
        /// then set from the stored type, since the Block does not hold it, and every binding is
        /// refreshed.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;
            if (ConditionType == ConditionTypes.Judgment)
            {
                TimeEnabled = false;
            }
            else
            {
                TimeEnabled = true;
            }

            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Refreshes every binding from the current Block.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        public void MoveToFirstBlockCommandExec()
        {
            MoveToBlock?.Invoke(currentItem.Block.Arg6);
        }

        public void MoveToJumpBlockCommandExec()
        {
            MoveToBlock?.Invoke(currentItem.Block.Arg2_4);
        }
    }
}
