/*
 * Backs the settings page of another block type that watches a range of blocks. Its properties
 * read and write fields of the selected item's Block, and the setters that write the Block record
 * the item with UndoManager before writing, then raise notifications. Changing the start block or
 * the block count raises UpdateWatchItems as well. The static methods need only a BlockItem: they
 * build the condition text, the AND/OR text against the previous block, and the range error that
 * GetWarning reports. UpdateBlockItem must assign the item before any Block-backed property is
 * read.
 */
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting72h : PageVMBase
    {
        /// <summary>
        /// Raised with Arg6 by MoveToFirstBlockCommand; nothing happens when no handler is
        /// attached.
        /// </summary>
        public event Action<int> MoveToBlock;
        /// <summary>
        /// Raised after FirstBlock or BlockCountTo15 has stored its new value and sent its
        /// notifications.
        /// </summary>
        public event Action UpdateWatchItems;

        public BlockSetting72h()
        {
            MoveToFirstBlockCommand = new DelegateCommand(MoveToFirstBlockCommandExec);
        }

        /// <summary>
        /// Null until UpdateBlockItem assigns it; every Block-backed property reads through it.
        /// </summary>
        BlockItem currentItem;

        // Commands
        public DelegateCommand MoveToFirstBlockCommand { get; private set; }

        // SelfLosical (Arg5_L) : 自ビットの操作
        public List<SelfLosicals> SelfLosicalItems { get => Enum.GetValues(typeof(SelfLosicals)).Cast<SelfLosicals>().ToList(); }
        public SelfLosicals SelfLosical
        {
            // Stored in Arg5_L. The setter also notifies SelfLosicalInformation, because that text
            // follows this value.
            get { return (SelfLosicals)currentItem.Block.Arg5_L; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_L = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => SelfLosical);
                OnPropertyChanged(() => SelfLosicalInformation);
            }
        }

        public string SelfLosicalInformation
        {
            get
            {
                // KEEP and TURN each have their own text; any other stored value shows none.
                switch (SelfLosical)
                {
                    case SelfLosicals.KEEP:
                        return Resources.SelfLosicalKeepInfomationMsg;

                    case SelfLosicals.TURN:
                        return Resources.SelfLosicalTurnInfomationMsg;

                    default:
                        return string.Empty;
                }
            }
        }

        // PreviousLosicalOperation (Arg5_H) : 前ビットとしての操作 (AND or ORのみ)
        public List<PreviousLosicalOperations> PreviousLosicalOperationItems { get => Enum.GetValues(typeof(PreviousLosicalOperations)).Cast<PreviousLosicalOperations>().ToList(); }
        public PreviousLosicalOperations PreviousLosicalOperation
        {
            // Stored in Arg5_H. The setter accepts any enum value, and
            // GetPreviousLosicalOperationString treats every value other than AND as OR.
            get { return (PreviousLosicalOperations)currentItem.Block.Arg5_H; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_H = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => PreviousLosicalOperation);
            }
        }

        public string PreviousLosicalOperationInformation
        {
            get
            {
                return Resources.PreviousLosicalOperationInfomationMsg;
            }
        }

        // 開始ブロック
        public List<string> BlockItems { get => BlockItemsSelections.Instance.Blocks; }
        public string FirstBlock
        {
            get { return BlockItems[currentItem.Block.Arg6]; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                // A string missing from BlockItems makes IndexOf return -1, and Convert.ToUInt16
                // then throws before Arg6 changes.
                currentItem.Block.Arg6 = (byte)Convert.ToUInt16(BlockItems.IndexOf(value));
                currentItem.ParameterChanged();
                OnPropertyChanged(() => FirstBlock);
                OnPropertyChanged(() => BlockCountTo15Error);
                // Raised last, after Arg6 and the error text have been updated.
                UpdateWatchItems?.Invoke();
            }
        }


        // 比較ブロック数
        public List<BlockCountsTo15> BlockCountTo15Items { get => Enum.GetValues(typeof(BlockCountsTo15)).Cast<BlockCountsTo15>().ToList(); }
        public BlockCountsTo15 BlockCountTo15
        {
            // Arg1 is the number of compared blocks counted from FirstBlock.
            get { return (BlockCountsTo15)currentItem.Block.Arg1; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => BlockCountTo15);
                OnPropertyChanged(() => BlockCountTo15Error);
                UpdateWatchItems?.Invoke();
            }
        }
        public string BlockCountTo15Error
        {
            get
            {
                return GetBlockCountTo15Error(currentItem);
            }
        }

        // 時間
        public int TimeValueTRUE
        {
            get { return Convert.ToInt32(currentItem.Block.Arg7_Byte0); }

            set
            {
                // The block keeps a single byte. In the default unchecked context only the low 8
                // bits are kept, and an unchanged byte skips the undo entry.
                if (currentItem.Block.Arg7_Byte0 == (byte)value)
                {
                    return;
                }

                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte0 = (byte)value;
                OnPropertyChanged(() => TimeValueTRUE);
                OnPropertyChanged(() => ActualTimeValueTRUE);
            }
        }

        // 時間単位
        public List<TimeUints> TimeUintItems { get => Enum.GetValues(typeof(TimeUints)).Cast<TimeUints>().ToList(); }
        public TimeUints TimeUintTRUE
        {
            get { return (TimeUints)currentItem.Block.Arg7_Byte3_Bit1_0; }

            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7_Byte3_Bit1_0 = (byte)value;
                OnPropertyChanged(() => TimeUintTRUE);
                OnPropertyChanged(() => ActualTimeValueTRUE);
            }
        }

        // 変換値
        public string ActualTimeValueTRUE
        {
            get
            {
                // The ratio is parameter entry (60, 60 + TimeUintTRUE), and zero is treated as 1.
                // Example: 4 with a ratio of 25 gives "100" plus the millisecond unit text.
                var ratio = BlockEditorManager.Instance.Params.GetParameterValue(60, 60 + (int)TimeUintTRUE);
                ratio = ratio == 0 ? 1 : ratio;
                return (TimeValueTRUE * ratio).ToString() + " " + Resources.MillisecondUnit;
            }
        }

        // 必要な情報を取得
        public static string GetConditionString(BlockItem item)
        {
            var firstItem = BlockItemsSelections.Instance.Blocks[item.Block.Arg6];
            // The last watched index is Arg6 + Arg1 - 1. For example, start 3 and count 4 gives 6.
            // Outside the list, the index is shown with an invalid-name text instead.
            var lastItem = item.Block.Arg6 + item.Block.Arg1 - 1 >= 0 && item.Block.Arg6 + item.Block.Arg1 - 1 < BlockItemsSelections.Instance.Blocks.Count ? BlockItemsSelections.Instance.Blocks[item.Block.Arg6 + item.Block.Arg1 - 1] : string.Format("{0} : {1}", item.Block.Arg6 + item.Block.Arg1 - 1, Resources.BlockItemNameInvalid);
            string not;
            // Any Arg5_L other than KEEP adds the NOT text, so both TURN and unknown values read
            // as negated.
            if (item.Block.Arg5_L == (byte)SelfLosicals.KEEP)
            {
                not = string.Empty;
            }
            else
            {
                not = Resources.ParamConditionsNot;
            }
            // Every piece comes from resources, unlike the fixed "(IF ... to ...)" text in
            // BlockSetting71h.
            return Resources.ParamConditionsIf + not + firstItem + Resources.ParamConditionsTo + lastItem + Resources.ParamConditionsEnd;
        }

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

        public static string GetPreviousLosicalOperationString(BlockItem item)
        {
            // Index 0 has no previous block, so there is no text; otherwise the block at position
            // Index - 1 in the parameter list decides.
            if (item.Block.Index == 0)
            {
                return string.Empty;
            }
            var prevBlock = BlockEditorManager.Instance.Params.Blocks[item.Block.Index - 1];
            // The AND/OR choice applies only when the previous block is CompareTo2, OnOffControlEx
            // or CompareTo3. Arg5_H equal to AND gives the AND text; any other value gives the OR
            // text.
            if (prevBlock.Code == (byte)BlockItem.BlockFunctionTypes.CompareTo2 ||
                prevBlock.Code == (byte)BlockItem.BlockFunctionTypes.OnOffControlEx ||
                prevBlock.Code == (byte)BlockItem.BlockFunctionTypes.CompareTo3)
            {
                if (item.Block.Arg5_H == (byte)PreviousLosicalOperations.AND)
                {
                    return Resources.PreviousLosicalOperationAND;
                }
                else
                {
                    return Resources.PreviousLosicalOperationOR;
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// First rejects a range past the end, for example start 10 and count 5 with 12 blocks.
        /// Then validate walks the range depth first: OnOff blocks pass, each CompareTo2 is checked
        /// through its own range one level deeper, and any other code gives -1.
        /// </summary>
        public static string GetBlockCountTo15Error(BlockItem item)
        {
            var blocks = BlockEditorManager.Instance.Params.Blocks;
            var Start = item.Block.Arg6;
            var Count = item.Block.Arg1;

            // 範囲チェック
            if (Start + Count > blocks.Count)
            {
                return Resources.MsgErrorWatchBlockOverflow;
            }

            Func<Block, int, int> validate = null;
            validate = (block, lv) =>
            {
                // The limit is on depth, not a total as in BlockSetting71h. The item is level 0,
                // so a chain of three nested CompareTo2 blocks below it reaches level 3 and gets
                // -2, while any number of siblings at lower levels pass. This also stops ranges
                // that lead back to themselves.
                if (lv >= 3)
                {
                    return -2; // 比較ブロックは３回まで
                }
                var blockStart = block.Arg6;
                var blockCount = block.Arg1;
                // 範囲チェック
                if (blockStart + blockCount > blocks.Count)
                {
                    return -1; // error
                }

                var blt = blocks.Where((v, i) => (blockStart <= i && i < blockStart + blockCount));
                int ret = 0;
                foreach (var bl in blt)
                {
                    switch (bl.Code)
                    {
                        case (byte)BlockItem.BlockFunctionTypes.OnOffControlEx: // OnOff
                            // This break leaves only the switch, so the loop goes on to the next
                            // block.
                            break;

                        case (byte)BlockItem.BlockFunctionTypes.CompareTo2:     // Compare
                            // A non-zero result from a deeper level is returned at once, so the
                            // first error found is the one reported.
                            ret = validate(bl, lv + 1);
                            if (ret == 0)
                            {
                                continue;
                            }
                            return ret;

                        default:    // 他の機能
                            return -1; // error
                    }
                }
                return ret;
            };

            // The root call starts at level 0; results other than -1 and -2 map to no message.
            var result = validate(item.Block, 0);
            switch (result)
            {
                case 0:
                    return string.Empty;

                case -1:
                    return Resources.MsgErrorWatchBlockInvalid;

                case -2:
                    return Resources.MsgErrorWatchBlockMaxCombination;

                default:
                    return string.Empty;
            }
        }

        /// <summary>
        /// On this page only the range check feeds the warning; there is no jump target to check.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            return GetBlockCountTo15Error(item) != string.Empty;
        }

        /// <summary>
        /// This page keeps no derived state, so assigning the item and refreshing every binding is
        /// enough.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;
            RaiseAllPropertyChanged();
        }

        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        public void MoveToFirstBlockCommandExec()
        {
            MoveToBlock?.Invoke(currentItem.Block.Arg6);
        }
    }
}
