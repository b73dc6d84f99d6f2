/*
 * Backs the settings page for a logic block that watches a range of blocks and combines its result
 * with the previous block. Each bound property maps to one argument field of the selected
 * BlockItem's Block. Each setter hands the item to UndoManager before writing, then notifies the
 * item and the view. UpdateBlockItem must supply the item before any property is read, and
 * changing the watched range also raises UpdateWatchItems for outside listeners. The static
 * methods build the list text and check the watched range: it may hold only 0x73 or 0x76 blocks,
 * with nested 0x76 blocks at most two levels below the selected block.
 */
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    /// <summary>
    /// currentItem is the only state; every property getter dereferences it, so the page is usable
    /// only once UpdateBlockItem has supplied a non-null item.
    /// </summary>
    public class BlockSetting76h : PageVMBase
    {
        /// <summary>
        /// ブロック設定クラス
        /// </summary>
        /// <remarks>ユーザ編集対象</remarks>
        private BlockItem currentItem = null;

        /// <summary>
        /// Raised by MoveToFirstBlockCommandExec with the index stored in Arg6.
        /// </summary>
        public event Action<int> MoveToBlock = null;

        /// <summary>
        /// Raised after FirstBlock or BlockCountTo15 changes; it carries no data, so listeners must
        /// read the new range from the block themselves.
        /// </summary>
        public event Action UpdateWatchItems = null;

        public BlockSetting76h()
        {
            // The command is created once here and always runs MoveToFirstBlockCommandExec.
            this.MoveToFirstBlockCommand = new DelegateCommand(this.MoveToFirstBlockCommandExec);
        }

        public DelegateCommand MoveToFirstBlockCommand { get; private set; }

        /// <summary>
        /// 論理の対象ブロック自分自身の実行条件Viewコンボボックス
        /// </summary>
        public List<SelfLosicals> SelfLosicalItems
        {
            get { return Enum.GetValues(typeof(SelfLosicals)).Cast<SelfLosicals>().ToList(); }
        }

        /// <summary>
        /// 論理演算の対象ブロック自分自身の実行条件プロパティ
        /// </summary>
        public SelfLosicals SelfLosical
        {
            // Arg5_L holds the block's own condition; GetConditionString adds the negation word
            // whenever it is non-zero.
            get { return (SelfLosicals)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.SelfLosical);
                // The information text depends on the chosen condition, so it is raised alongside.
                this.OnPropertyChanged(() => this.SelfLosicalInformation);
            }
        }

        /// <summary>
        /// 論理演算の対象ブロック自分自身の実行条件情報プロパティ
        /// </summary>
        public string SelfLosicalInformation
        {
            get
            {
                // Only KEEP and TURN have a message; any other stored value gives an empty string.
                switch (this.SelfLosical)
                {
                    case SelfLosicals.KEEP: return Resources.SelfLosicalKeepInfomationMsg;
                    case SelfLosicals.TURN: return Resources.SelfLosicalTurnInfomationMsg;
                    default: return string.Empty;
                }
            }
        }

        /// <summary>
        /// 論理の1つ前ブロックとの論理演算種類Viewコンボボックス
        /// </summary>
        public List<PreviousLosicalOperations> PreviousLosicalOperationItems
        {
            get { return Enum.GetValues(typeof(PreviousLosicalOperations)).Cast<PreviousLosicalOperations>().ToList(); }
        }

        /// <summary>
        /// 論理の1つ前ブロックとの論理演算種類プロパティ
        /// </summary>
        public PreviousLosicalOperations PreviousLosicalOperation
        {
            // Arg5_H holds the operation with the previous block:
            // GetPreviousLosicalOperationString reads 0 as AND and any other value as OR.
            get { return (PreviousLosicalOperations)this.currentItem.Block.Arg5_H; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_H = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.PreviousLosicalOperation);
            }
        }

        /// <summary>
        /// 論理の1つ前ブロックとの論理演算種類情報プロパティ
        /// </summary>
        public string PreviousLosicalOperationInformation
        {
            // Fixed text that does not depend on the selected operation.
            get { return Resources.PreviousLosicalOperationInfomationMsg; }
        }

        /// <summary>
        /// ブロック項目文字列リスト
        /// </summary>
        public List<string> BlockItems
        {
            get { return BlockItemsSelections.Instance.Blocks; }
        }

        /// <summary>
        /// 監視先頭ブロックViewコンボボックス
        /// </summary>
        public string FirstBlock
        {
            // Arg6 indexes the name list directly: for example, Arg6 = 0 shows the first name.
            get { return this.BlockItems[this.currentItem.Block.Arg6]; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                // The chosen name is turned back into its list position; IndexOf returns the first
                // match, so duplicate names always map to the earlier position.
                this.currentItem.Block.Arg6 = (byte)Convert.ToUInt16(this.BlockItems.IndexOf(value));
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.FirstBlock);
                this.OnPropertyChanged(() => this.BlockCountTo15Error);
                // Listeners are told only after the block and the page notifications are updated,
                // so they observe the new range.
                this.UpdateWatchItems?.Invoke();
            }
        }

        /// <summary>
        /// 監視数(MAX:15)Viewコンボボックス
        /// </summary>
        public List<BlockCountsTo15> BlockCountTo15Items
        {
            get { return Enum.GetValues(typeof(BlockCountsTo15)).Cast<BlockCountsTo15>().ToList(); }
        }

        /// <summary>
        /// 監視数(MAX:15)プロパティ
        /// </summary>
        public BlockCountsTo15 BlockCountTo15
        {
            // Arg1 is the number of watched blocks counted from Arg6; the condition text and the
            // error check read the same pair.
            get { return (BlockCountsTo15)this.currentItem.Block.Arg1; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg1 = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.BlockCountTo15);
                this.OnPropertyChanged(() => this.BlockCountTo15Error);
                // A new count changes the watched range, so both the error text and outside
                // listeners are refreshed.
                this.UpdateWatchItems?.Invoke();
            }
        }

        /// <summary>
        /// 監視数(MAX:15)エラープロパティ
        /// </summary>
        public string BlockCountTo15Error
        {
            // Recomputed on every read from the editor's current block list.
            get { return GetBlockCountTo15Error(this.currentItem); }
        }

        /// <summary>
        /// TRUE時タイマー値プロパティ
        /// </summary>
        public int TimeValueTRUE
        {
            // Raw timer count stored in Arg7_Byte0; ActualTimeValueTRUE scales it to milliseconds.
            get { return Convert.ToInt32(this.currentItem.Block.Arg7_Byte0); }
            set
            {
                // The comparison uses only the low byte of value: setting 266 while 10 is stored
                // counts as no change and records no undo step.
                if (this.currentItem.Block.Arg7_Byte0 == (byte)value)
                {
                    return;
                }
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg7_Byte0 = (byte)value;
                // Only the page's own two notifications follow the write; the item is not sent
                // ParameterChanged here.
                this.OnPropertyChanged(() => this.TimeValueTRUE);
                this.OnPropertyChanged(() => this.ActualTimeValueTRUE);
            }
        }

        /// <summary>
        /// タイム単位Viewコンボボックス
        /// </summary>
        /// <remarks>TRUE時・FALSE時共通</remarks>
        public List<TimeUints> TimeUintItems
        {
            get { return Enum.GetValues(typeof(TimeUints)).Cast<TimeUints>().ToList(); }
        }

        /// <summary>
        /// TRUE時タイム単位プロパティ
        /// </summary>
        public TimeUints TimeUintTRUE
        {
            // The TRUE unit is read from Arg7_Byte3_Bit1_0; TimeUintFALSE uses Arg7_Byte3_Bit3_2.
            get { return (TimeUints)this.currentItem.Block.Arg7_Byte3_Bit1_0; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg7_Byte3_Bit1_0 = (byte)(int)value;
                this.OnPropertyChanged(() => this.TimeUintTRUE);
                this.OnPropertyChanged(() => this.ActualTimeValueTRUE);
            }
        }

        /// <summary>
        /// TRUE時実値プロパティ
        /// </summary>
        public string ActualTimeValueTRUE
        {
            get
            {
                // The rate comes from the parameter table at (60, 60 + unit number), and a rate of
                // 0 is replaced by 1. Example: count 4 with rate 100 gives "400" followed by the
                // millisecond unit text.
                int rate = BlockEditorManager.Instance.Params.GetParameterValue(60, 60 + (int)this.TimeUintTRUE);
                rate = rate == 0 ? 1 : rate;
                return (this.TimeValueTRUE * rate).ToString() + " " + Resources.MillisecondUnit;
            }
        }

        /// <summary>
        /// FALSE時タイマー値プロパティ
        /// </summary>
        public int TimeValueFALSE
        {
            // Raw count for the FALSE case in Arg7_Byte1, with the same low-byte no-change check
            // as TimeValueTRUE.
            get { return Convert.ToInt32(this.currentItem.Block.Arg7_Byte1); }
            set
            {
                if (this.currentItem.Block.Arg7_Byte1 == (byte)value)
                {
                    return;
                }
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg7_Byte1 = (byte)value;
                this.OnPropertyChanged(() => this.TimeValueFALSE);
                this.OnPropertyChanged(() => this.ActualTimeValueFALSE);
            }
        }

        /// <summary>
        /// FALSE時タイム単位プロパティ
        /// </summary>
        public TimeUints TimeUintFALSE
        {
            get { return (TimeUints)this.currentItem.Block.Arg7_Byte3_Bit3_2; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg7_Byte3_Bit3_2 = (byte)(int)value;
                this.OnPropertyChanged(() => this.TimeUintFALSE);
                this.OnPropertyChanged(() => this.ActualTimeValueFALSE);
            }
        }

        /// <summary>
        /// FALSE時実値プロパティ
        /// </summary>
        public string ActualTimeValueFALSE
        {
            get
            {
                // Same scaling as the TRUE case but driven by the FALSE unit: count 3 with a
                // stored rate of 0 shows 3.
                int rate = BlockEditorManager.Instance.Params.GetParameterValue(60, 60 + (int)this.TimeUintFALSE);
                rate = rate == 0 ? 1 : rate;
                return (this.TimeValueFALSE * rate).ToString() + " " + Resources.MillisecondUnit;
            }
        }

        /// <summary>
        /// 条件文字列を取得する
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        /// <remarks>ブロック一覧表示時に利用する</remarks>
        public static string GetConditionString(BlockItem item)
        {
            // Any non-zero Arg5_L puts the negation word before the first name.
            string NOT = (item.Block.Arg5_L == 0) ? string.Empty : Resources.ParamConditionsNot;
            string first = BlockItemsSelections.Instance.Blocks[item.Block.Arg6];
            // The last watched index is first + count - 1; when it is outside the name list it is
            // shown as that number with an invalid-name label instead of throwing. With count 0
            // the last index is first - 1.
            string last = ((item.Block.Arg6 + item.Block.Arg1 - 1) >= 0 && (item.Block.Arg6 + item.Block.Arg1 - 1) < BlockItemsSelections.Instance.Blocks.Count) ?
                BlockItemsSelections.Instance.Blocks[item.Block.Arg6 + item.Block.Arg1 - 1] :
                $"{item.Block.Arg6 + item.Block.Arg1 - 1} : {Resources.BlockItemNameInvalid}";
            // With Arg5_L = 0, Arg6 = 4 and Arg1 = 2, the result is the If word, the names at
            // positions 4 and 5, and the End word, with no negation.
            return Resources.ParamConditionsIf + NOT + first + Resources.ParamConditionsTo + last + Resources.ParamConditionsEnd;
        }

        /// <summary>
        /// パラメータ文言1取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam1(BlockItem item)
        {
            // This block type shows no parameter columns; all four texts and all four titles are
            // empty.
            return string.Empty;
        }

        /// <summary>
        /// パラメータ文言2取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam2(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ文言3取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam3(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ文言4取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam4(BlockItem item)
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ項目名1取得
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle1()
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ項目名2取得
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle2()
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ項目名3取得
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle3()
        {
            return string.Empty;
        }

        /// <summary>
        /// パラメータ項目名4取得
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle4()
        {
            return string.Empty;
        }

        /// <summary>
        /// 1つ前ブロック論理演算パラメータ文言情報を取得
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetPreviousLosicalOperationString(BlockItem item)
        {
            // The first block has no predecessor, so no operation text is shown for it.
            if (item.Block.Index == 0)
            {
                return string.Empty;
            }
            // Block.Index is used as a position in the editor's block list to find the
            // predecessor.
            Block previousBlock = BlockEditorManager.Instance.Params.Blocks[item.Block.Index - 1];
            // An operation is shown only when the previous block has code 0x72, 0x73 or 0x76;
            // Arg5_H = 0 gives AND and any other value gives OR.
            if (previousBlock.Code == 0x72 || previousBlock.Code == 0x73 || previousBlock.Code == 0x76)
            {
                if (item.Block.Arg5_H == 0)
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
        /// 監視数(MAX:15)エラー文字列を取得する
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetBlockCountTo15Error(BlockItem item)
        {
            // Indexes here are positions in the editor's block list.
            List<Block> blocks = BlockEditorManager.Instance.Params.Blocks;
            var first = item.Block.Arg6;
            var count = item.Block.Arg1;
            // The range must fit: with 10 blocks, first 8 and count 3 give 11 > 10, so the
            // overflow message is returned. A count of 0 passes, and validation then finds nothing
            // to reject.
            if (first + count > blocks.Count)
            {
                return Resources.MsgErrorWatchBlockOverflow;
            }

            // Declared before it is assigned so that the lambda can call itself.
            Func<Block, int, int> validate = null;
            validate = new Func<Block, int, int>((block, lv) =>
            {
                // lv is the nesting depth: the selected block is 0, and each 0x76 found in a range
                // is checked one level deeper. A 0x76 at depth 3 therefore gives -2, and the same
                // limit ends the recursion when ranges refer back to each other.
                if (lv >= 3)
                {
                    return -2;
                }
                var blockFirst = block.Arg6;
                var blockCount = block.Arg1;
                // A nested block's own range must also fit in the list; otherwise -1 is returned.
                if (blockFirst + blockCount > blocks.Count)
                {
                    return -1;
                }

                // At depth 0 this loop walks the selected block's own range, so any code other
                // than 0x73 or 0x76 there also yields -1.
                var b = blocks.Where((v, i) => blockFirst <= i && i < blockFirst + blockCount);
                var x = 0;
                foreach (var target in b)
                {
                    if (target.Code == 0x73)
                    {
                        // OK
                        continue;
                    }
                    if (target.Code == 0x76)
                    {
                        // Recurse one level deeper; a non-zero result stops this loop and is
                        // passed upward unchanged.
                        x = validate(target, lv + 1);
                        if (x == 0)
                        {
                            continue;
                        }
                        break;
                    }
                    // Any code other than 0x73 or 0x76 gives -1.
                    x = -1;
                    break;
                }
                return x;
            });
            // The check starts at depth 0; a result of 0 means no error and maps to the empty
            // string.
            switch (validate(item.Block, 0))
            {
                case -1:
                    // Error
                    return Resources.MsgErrorWatchBlockInvalid;
                case -2:
                    // Error
                    return Resources.MsgErrorWatchBlockMax15Combination;
                default:
                    // OK
                    break;
            }
            return string.Empty;
        }

        /// <summary>
        /// 警告通知
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static bool GetWarning(BlockItem item)
        {
            // Any non-empty error text counts as a warning, so warnings match exactly the cases
            // GetBlockCountTo15Error reports.
            return (GetBlockCountTo15Error(item) != string.Empty);
        }

        /// <summary>
        /// ブロック選択時処理
        /// </summary>
        /// <param name="selected">選択されたブロック</param>
        public void UpdateBlockItem(BlockItem selected)
        {
            // The item must be replaced before the refresh, because every getter reads currentItem
            // when the view re-queries it.
            this.currentItem = selected;
            this.RaiseAllPropertyChanged();
        }

        public override void ParameterChanged()
        {
            // Re-raises every property so that the view re-reads all values from currentItem.
            this.RaiseAllPropertyChanged();
        }

        public void MoveToFirstBlockCommandExec()
        {
            // Passes Arg6, the index of the first watched block, to any subscriber; nothing
            // happens when none is attached.
            this.MoveToBlock?.Invoke(this.currentItem.Block.Arg6);
        }
    }
}
