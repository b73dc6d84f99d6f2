/*
 * Backs the settings page for a block that watches a range of other blocks. Each bound property
 * reads or writes one argument field of the selected BlockItem's Block. Each setter first hands
 * the item to UndoManager, then notifies the item and the view. UpdateBlockItem must supply the
 * item before any property is read, and it re-raises every property, as ParameterChanged does. The
 * static methods build the block list text and validate the watched range without a page instance.
 * That range starts at index Arg6, holds Arg1 blocks, may contain only blocks of code 0x73 or
 * 0x76, and is subject to shared nesting and condition limits.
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
    /// <summary>
    /// currentItem is the only state; every property getter dereferences it, so the page is usable
    /// only once UpdateBlockItem has supplied a non-null item.
    /// </summary>
    public class BlockSetting75h : PageVMBase
    {
        /// <summary>
        /// ブロック設定クラス
        /// </summary>
        /// <remarks>ユーザ編集対象</remarks>
        private BlockItem currentItem = null;

        /// <summary>
        /// Raised by MoveToFirstBlockCommandExec with the index stored in Arg6; subscribers decide
        /// what to do with it.
        /// </summary>
        public event Action<int> MoveToBlock = null;

        public BlockSetting75h()
        {
            // The command is created once here and always runs MoveToFirstBlockCommandExec.
            this.MoveToFirstBlockCommand = new DelegateCommand(this.MoveToFirstBlockCommandExec);
        }

        public DelegateCommand MoveToFirstBlockCommand { get; private set; }

        /// <summary>
        /// この関数ブロックを停止する有無プロパティ
        /// </summary>
        public bool StopThisBlock {
            get
            {
                // Arg5_H is read as a flag: 0 means the block is stopped, and any other value
                // reads as not stopped.
                if (this.currentItem.Block.Arg5_H == 0)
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
                // The item reaches UndoManager before Arg5_H is touched; the setter then writes
                // only 0 or 1, whatever non-zero value was stored before.
                UndoManager.Instance.Do(this.currentItem);
                if (value)
                {
                    this.currentItem.Block.Arg5_H = 0;
                }
                else
                {
                    this.currentItem.Block.Arg5_H = 1;
                }
                // The item is told of the change first; only then does the page raise its own
                // notification.
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.StopThisBlock);
            }
        }

        /// <summary>
        /// ブロックの実行方式種類Viewコンボボックス
        /// </summary>
        public List<RunTypes> RunTypeItems
        {
            get {
                // 同期実行は 未サポート
                return new List<RunTypes>() { RunTypes.Async };
            }
        }

        /// <summary>
        /// ブロックの実行方式種類プロパティ
        /// </summary>
        public RunTypes RunType
        {
            // The stored byte is cast straight to RunTypes, so a stored value other than Async is
            // still shown even though RunTypeItems offers only Async.
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                // The enum value is narrowed to a byte for storage in Arg5_L.
                this.currentItem.Block.Arg5_L = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.RunType);
            }
        }

        /// <summary>
        /// ブロック項目文字列リスト
        /// </summary>
        public List<string> BlockItems
        {
            // Positions in this shared name list are what Arg6 stores and what FirstBlock and
            // GetConditionString index.
            get { return BlockItemsSelections.Instance.Blocks; }
        }

        /// <summary>
        /// 登録先Viewコンボボックス
        /// </summary>
        public List<EntryDestinations> EntryDestinationItems
        {
            // Offers every defined EntryDestinations value; a new list is built on each read.
            get { return Enum.GetValues(typeof(EntryDestinations)).Cast<EntryDestinations>().ToList(); }
        }

        /// <summary>
        /// 登録先プロパティ
        /// </summary>
        public EntryDestinations EntryDestination
        {
            // Arg2 holds the destination as a byte; GetParam1 reads the same field for the block
            // list.
            get { return (EntryDestinations)this.currentItem.Block.Arg2; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg2 = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.EntryDestination);
            }
        }

        /// <summary>
        /// 関数Indexプロパティ
        /// </summary>
        public string FirstBlock
        {
            // Arg6 is used directly as a position in the name list: for example, Arg6 = 3 shows
            // the fourth name.
            get { return this.BlockItems[this.currentItem.Block.Arg6]; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                // The chosen name is turned back into its list position and stored in Arg6;
                // IndexOf returns the first match, so duplicate names always map to the earlier
                // position.
                this.currentItem.Block.Arg6 = (byte)Convert.ToUInt16(this.BlockItems.IndexOf(value));
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.FirstBlock);
                // Moving the first block changes which blocks are watched, so the error text is
                // raised for re-evaluation.
                this.OnPropertyChanged(() => this.BlockCountTo15Error);
            }
        }

        /// <summary>
        /// 監視数Viewコンボボックス
        /// </summary>
        public List<BlockCountsTo15> BlockCountTo15Items
        {
            get { return Enum.GetValues(typeof(BlockCountsTo15)).Cast<BlockCountsTo15>().ToList(); }
        }

        /// <summary>
        /// 監視数プロパティ
        /// </summary>
        /// <remarks>最大15まで</remarks>
        public BlockCountsTo15 BlockCountTo15
        {
            // Arg1 is the number of watched blocks counted from Arg6; GetConditionString and
            // GetBlockCountTo15Error read the same pair.
            get { return (BlockCountsTo15)this.currentItem.Block.Arg1; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg1 = (byte)(int)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.BlockCountTo15);
                // A new count changes the watched range, so the error text is raised as well.
                this.OnPropertyChanged(() => this.BlockCountTo15Error);
            }
        }

        /// <summary>
        /// 監視数エラープロパティ
        /// </summary>
        public string BlockCountTo15Error
        {
            // Recomputed on every read from the editor's current block list, so it reflects edits
            // to other blocks whenever a full refresh is raised.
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
                // Only the page's own two notifications follow the write; the item itself is not
                // sent ParameterChanged here.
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
                // The rate is looked up in the parameter table at (60, 60 + unit number), and a
                // rate of 0 is replaced by 1 so the raw count is shown unchanged. Example: count 5
                // with rate 10 gives "50" followed by the millisecond unit text.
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

        #region Static Methods

        /// <summary>
        /// 条件文字列を取得する
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        /// <remarks>ブロック一覧表示時に利用する</remarks>
        public static string GetConditionString(BlockItem item)
        {
            // The first name is taken from the list by Arg6 with no bounds check; only the last
            // name is range-checked.
            string first = BlockItemsSelections.Instance.Blocks[item.Block.Arg6];
            // The last index is first + count - 1; when it is outside the name list it is shown as
            // that number with an invalid-name label.
            string last = ((item.Block.Arg6 + item.Block.Arg1 - 1) >= 0 && (item.Block.Arg6 + item.Block.Arg1 - 1) < BlockItemsSelections.Instance.Blocks.Count) ?
                BlockItemsSelections.Instance.Blocks[item.Block.Arg6 + item.Block.Arg1 - 1] : 
                $"{item.Block.Arg6 + item.Block.Arg1 - 1} : {Resources.BlockItemNameInvalid}";
            // The text is the If word, the first name, the To word, the last name and the End
            // word. For example, Arg6 = 2 and Arg1 = 3 name positions 2 and 4.
            return Resources.ParamConditionsIf + first + Resources.ParamConditionsTo + last + Resources.ParamConditionsEnd;
        }

        /// <summary>
        /// パラメータ文言1取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam1(BlockItem item)
        {
            // Label of the destination stored in Arg2, shown under the title from GetParamTitle1.
            return EnumDisplayNameAttribute.GetLabel((EntryDestinations)item.Block.Arg2);
        }

        /// <summary>
        /// パラメータ文言2取得
        /// </summary>
        /// <param name="item">対象ブロック</param>
        /// <returns></returns>
        public static string GetParam2(BlockItem item)
        {
            // This block type fills only the first parameter column; texts and titles 2 to 4 are
            // empty.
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
            return Resources.RegistrationDestination;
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
        /// 監視数(MAX:15)エラー文字列を取得する
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetBlockCountTo15Error(BlockItem item)
        {
            // Indexes here are positions in the editor's block list, which both the pre-check and
            // the recursive check walk.
            List<Block> blocks = BlockEditorManager.Instance.Params.Blocks;
            // count76h and count73h are captured by the recursive lambda below and shared by every
            // level, so they total the 0x76 and 0x73 blocks met across the whole nested range, not
            // per level.
            int count76h;
            int count73h;
            var first = item.Block.Arg6;
            var count = item.Block.Arg1;
            // The range must fit: with 10 blocks, first 8 and count 3 give 11 > 10, so the
            // overflow message is returned. A count of 0 passes and leaves nothing to check.
            if (first + count > blocks.Count)
            {
                return Resources.MsgErrorWatchBlockOverflow;
            }

            // Every directly watched block must be 0x73 or 0x76; the first other code ends the
            // check with the invalid message.
            var b = blocks.Where((v, i) => first <= i && i < first + count); ;
            foreach (var v in b)
            {
                if (v.Code == 0x73 || v.Code == 0x76)
                {
                    // OK
                    continue;
                }
                return Resources.MsgErrorWatchBlockInvalid;
            }
            count76h = 0;
            count73h = 0;

            // Declared before it is assigned so that the lambda can call itself.
            Func<Block, int> validate = null;
            validate = new Func<Block, int>((block) =>
            {
                // Each 0x76 met in any range is counted before its own check, so the check for the
                // fifth one sees 5 here and returns -2; the selected block itself is never
                // counted.
                if (count76h >= 5)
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

                var targets = blocks.Where((v, i) => blockFirst <= i && i < blockFirst + blockCount);
                var x = 0;
                foreach (var target in targets)
                {
                    if (target.Code == 0x73)
                    {
                        // OK
                        count73h++;
                        continue;
                    }
                    if (target.Code == 0x76)
                    {
                        count76h++;
                        // Recurse into the nested block's range; a non-zero result stops this loop
                        // and is passed upward.
                        x = validate(target);
                        if (x == 0)
                        {
                            continue;
                        }
                        break;
                    }
                    // Any code other than 0x73 or 0x76 in a nested range gives -1.
                    x = -1;
                    break;
                }
                // This total test runs after the loop and overrides x. Once nine or more 0x73
                // blocks have been counted, it yields -3 even when a nested call returned -1 or
                // -2.
                if (count73h >= 9)
                {
                    return -3;
                }
                return x;
            });
            // The top call starts with both counts at 0; a result of 0 means no error and maps to
            // the empty string.
            switch (validate(item.Block))
            {
                case -1:
                    // Error
                    return Resources.MsgErrorWatchBlockInvalid;
                case -2:
                    // Error
                    return Resources.MsgErrorWatchBlockMax15Combination;
                case -3:
                    // Error
                    return Resources.MsgErrorWatchBlockMaxCondition;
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

        #endregion Static Methods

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
