/*
 * Presents one model block as a row of the block list. Type turns the block's code into a block
 * type, keeping it only when the block version set in BlockEditorManager offers that code. Every
 * displayed text (name, parameter values and titles, condition, logical operation, next block,
 * warning) is chosen by switching on that type and calling the matching settings page's static
 * helper. None of these values is stored, so each is recomputed on every read, and
 * ParameterChanged must follow any change to the block. IndexChanged keeps block number references
 * in step when blocks are inserted or deleted.
 */
using System.Collections.Generic;
using System.Windows;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using BlockEditor2.ViewModel.Pages;
using SolveRex.ViewModel;

namespace BlockEditor2.ViewModel
{
    /// <summary>
    /// One line of the block list: wraps a model block, names its type from its code and shows the
    /// summary that the block's settings page gives for it.
    /// </summary>
    public class BlockItem : ViewModelBase
    {
        /// <summary>ブロックの機能種別（値はブロックのコード）</summary>
        public enum BlockFunctionTypes
        {
            /// <summary>
            /// Each member's value is the block code itself, so Type can cast Block.Code straight
            /// to this enum. BlockUnsupported is in no SupportedBlocks list; Type only returns it
            /// as the fallback.
            /// </summary>
            Empty = 0x00,
            Block01h = 0x01,
            Block02h = 0x02,
            Block03h = 0x03,
            Block04h = 0x04,
            Block05h = 0x05,
            Block06h = 0x06,
            Block07h = 0x07,
            Block08h = 0x08,
            Block09h = 0x09,
            Block0Ah = 0x0A,
            Block0Bh = 0x0B,
            Block0Ch = 0x0C,
            Block0Dh = 0x0D,
            Block60h = 0x60,
            Block61h = 0x61,
            Block62h = 0x62,
            Block70h = 0x70,
            Block71h = 0x71,
            Block72h = 0x72,
            Block73h = 0x73,
            Block74h = 0x74,
            Block75h = 0x75,
            Block76h = 0x76,
            BlockUnsupported = 0xFF,

            // Names under which the pages' checks refer to codes: 72h, 73h and 76h are fixed by the
            // checks' own code comparisons; the others name no code the editor defines, so they
            // match no block.
            CompareTo2 = Block72h,
            /// <summary>
            /// These names are the same constants as Block72h, Block73h and Block76h, so a switch
            /// on Type matches them under either name and cannot list both as separate cases.
            /// </summary>
            OnOffControlEx = Block73h,
            CompareTo3 = Block76h,
            /// <summary>
            /// The members after TeachingModeStart take the following values by C# rules: WaitT is
            /// 0xF1, up to NextBlockNoWithPassPoint at 0xFA. None of them equals BlockUnsupported,
            /// and none is in any SupportedBlocks list, so Type never yields them.
            /// </summary>
            TeachingModeStart = 0xF0,
            WaitT, WaitS, WaitH, If, Else, End,
            NextBlockNo, ConditionalJump, SelectJump, NextBlockNoWithPassPoint,
        }

        /// <summary>関連パラメータの種別</summary>
        public enum RelatedParameterTypes
        {
            None,
            Speed,
            Time,
            SpeedTime,
            Jog,
            Homing,
            Unit,
        }

        /// <summary>
        /// This is the version 0 set and also the base copied into the version 1 and 2 lists. It
        /// must stay declared above SupportedBlocks, because static initializers run in text order
        /// and the copies read it while SupportedBlocks is built. Version 0's entry is this same
        /// list instance, while versions 1 and 2 get copies, so a later change to this list reaches
        /// version 0 only.
        /// </summary>
        private static readonly List<BlockFunctionTypes> Version0Blocks = new List<BlockFunctionTypes>
        {
            BlockFunctionTypes.Empty,
            BlockFunctionTypes.Block01h, BlockFunctionTypes.Block02h, BlockFunctionTypes.Block03h,
            BlockFunctionTypes.Block04h, BlockFunctionTypes.Block05h, BlockFunctionTypes.Block06h,
            BlockFunctionTypes.Block07h, BlockFunctionTypes.Block08h, BlockFunctionTypes.Block09h,
            BlockFunctionTypes.Block0Ah, BlockFunctionTypes.Block0Bh, BlockFunctionTypes.Block0Ch, BlockFunctionTypes.Block0Dh,
        };

        /// <summary>
        /// Block types each block homing version offers, by version. Version 1 adds the pressure
        /// blocks (the pressure compare targets are hidden for version 0), version 2 the added
        /// functions 70h–76h.
        /// </summary>
        public static Dictionary<int, List<BlockFunctionTypes>> SupportedBlocks { get; } = new Dictionary<int, List<BlockFunctionTypes>>
        {
            { 0, Version0Blocks },
            { 1, new List<BlockFunctionTypes>(Version0Blocks)
                {
                    BlockFunctionTypes.Block60h, BlockFunctionTypes.Block61h, BlockFunctionTypes.Block62h,
                }
            },
            { 2, new List<BlockFunctionTypes>(Version0Blocks)
                {
                    BlockFunctionTypes.Block60h, BlockFunctionTypes.Block61h, BlockFunctionTypes.Block62h,
                    BlockFunctionTypes.Block70h, BlockFunctionTypes.Block71h, BlockFunctionTypes.Block72h,
                    BlockFunctionTypes.Block73h, BlockFunctionTypes.Block74h, BlockFunctionTypes.Block75h,
                    BlockFunctionTypes.Block76h,
                }
            },
        };

        /// <summary>
        /// These fields hold the row's own state, kept in the item and not in the block, so ClearAs
        /// and CopyTo leave them unchanged.
        /// </summary>
        private bool isCopy;
        private bool isCurrent;
        /// <summary>
        /// The row starts with a white background, light gray text and normal weight, all held as
        /// plain strings.
        /// </summary>
        private string bgColor = "White";
        private string color = "LightGray";
        private string fontWeight = "Normal";
        /// <summary>
        /// The insert menu text starts as Resources.Insert and can be replaced through
        /// RightClickInsert.
        /// </summary>
        private string rightClickInsert = Resources.Insert;

        /// <summary>
        /// Stores the block and reads it on every property access, so nothing shown here is cached
        /// per item.
        /// </summary>
        public BlockItem(Block block)
        {
            Block = block;
        }

        /// <summary>モデルのブロック</summary>
        public Block Block { get; }

        /// <summary>ブロック番号</summary>
        public int No => Block.Index;

        /// <summary>
        /// The type of the block's code; a code that the current block version does not offer is
        /// unsupported.
        /// </summary>
        public BlockFunctionTypes Type
        {
            get
            {
                // Example: code 0x60 yields Block60h when BlockVersion is 1 or 2, but
                // BlockUnsupported when it is 0. A version with no entry in SupportedBlocks makes
                // every block unsupported, Empty included.
                var type = (BlockFunctionTypes)Block.Code;
                // The list is looked up on each read, so changing BlockEditorManager's block
                // version changes Type, and with it every text below, without any change to the
                // block.
                if (SupportedBlocks.TryGetValue(BlockEditorManager.Instance.BlockVersion, out var list) && list.Contains(type))
                {
                    return type;
                }
                return BlockFunctionTypes.BlockUnsupported;
            }
        }

        /// <summary>ブロック種別名</summary>
        public string TypeString
        {
            get
            {
                // All four codes 0Ah to 0Dh share one name. Every type Type can return has a case
                // here except BlockUnsupported, which is the only one that reaches the default.
                switch (Type)
                {
                    case BlockFunctionTypes.Empty: return Resources.BlockItemNameEmpty;
                    case BlockFunctionTypes.Block01h: return Resources.BlockItemName01h;
                    case BlockFunctionTypes.Block02h: return Resources.BlockItemName02h;
                    case BlockFunctionTypes.Block03h: return Resources.BlockItemName03h;
                    case BlockFunctionTypes.Block04h: return Resources.BlockItemName04h;
                    case BlockFunctionTypes.Block05h: return Resources.BlockItemName05h;
                    case BlockFunctionTypes.Block06h: return Resources.BlockItemName06h;
                    case BlockFunctionTypes.Block07h: return Resources.BlockItemName07h;
                    case BlockFunctionTypes.Block08h: return Resources.BlockItemName08h;
                    case BlockFunctionTypes.Block09h: return Resources.BlockItemName09h;
                    case BlockFunctionTypes.Block0Ah:
                    case BlockFunctionTypes.Block0Bh:
                    case BlockFunctionTypes.Block0Ch:
                    case BlockFunctionTypes.Block0Dh: return Resources.BlockItemName0Ah;
                    case BlockFunctionTypes.Block60h: return Resources.BlockItemName60h;
                    case BlockFunctionTypes.Block61h: return Resources.BlockItemName61h;
                    case BlockFunctionTypes.Block62h: return Resources.BlockItemName62h;
                    case BlockFunctionTypes.Block70h: return Resources.BlockItemName70h;
                    case BlockFunctionTypes.Block71h: return Resources.BlockItemName71h;
                    case BlockFunctionTypes.Block72h: return Resources.BlockItemName72h;
                    case BlockFunctionTypes.Block73h: return Resources.BlockItemName73h;
                    case BlockFunctionTypes.Block74h: return Resources.BlockItemName74h;
                    case BlockFunctionTypes.Block75h: return Resources.BlockItemName75h;
                    case BlockFunctionTypes.Block76h: return Resources.BlockItemName76h;
                    default: return Resources.BlockItemNameUnsupported;
                }
            }
        }

        /// <summary>
        /// These are six fixed column slots. A slot past the number of getters the block's page
        /// supplies stays empty, so only 08h and 74h fill slots 5 and 6, and Empty and 0Ah to 0Dh
        /// show no values at all.
        /// </summary>
        public string Param1 => GetParam(1);
        public string Param2 => GetParam(2);
        public string Param3 => GetParam(3);
        public string Param4 => GetParam(4);
        public string Param5 => GetParam(5);
        public string Param6 => GetParam(6);
        /// <summary>
        /// Titles come from the same pages, but their getters take no item, so a title depends only
        /// on the block type and never on the block's values.
        /// </summary>
        public string ParamTitle1 => GetParamTitle(1);
        public string ParamTitle2 => GetParamTitle(2);
        public string ParamTitle3 => GetParamTitle(3);
        public string ParamTitle4 => GetParamTitle(4);
        public string ParamTitle5 => GetParamTitle(5);
        public string ParamTitle6 => GetParamTitle(6);

        /// <summary>条件式の文字列</summary>
        public string ConditionString
        {
            get
            {
                // Types without a condition helper here, such as 01h or 70h, show an empty
                // condition.
                switch (Type)
                {
                    case BlockFunctionTypes.Block0Ah:
                    case BlockFunctionTypes.Block0Bh:
                    case BlockFunctionTypes.Block0Ch:
                    case BlockFunctionTypes.Block0Dh: return Pages.BlockSetting0Ah.GetConditionString(this);
                    case BlockFunctionTypes.Block71h: return Pages.BlockSetting71h.GetConditionString(this);
                    case BlockFunctionTypes.Block72h: return Pages.BlockSetting72h.GetConditionString(this);
                    case BlockFunctionTypes.Block73h: return Pages.BlockSetting73h.GetConditionString(this);
                    case BlockFunctionTypes.Block75h: return Pages.BlockSetting75h.GetConditionString(this);
                    case BlockFunctionTypes.Block76h: return Pages.BlockSetting76h.GetConditionString(this);
                    default: return string.Empty;
                }
            }
        }

        /// <summary>前ブロックとの論理演算の文字列</summary>
        public string PreviousLosicalOperationString
        {
            get
            {
                // Only 72h, 73h and 76h show a logical operation with the preceding block; every
                // other type shows an empty string.
                switch (Type)
                {
                    case BlockFunctionTypes.Block72h: return Pages.BlockSetting72h.GetPreviousLosicalOperationString(this);
                    case BlockFunctionTypes.Block73h: return Pages.BlockSetting73h.GetPreviousLosicalOperationString(this);
                    case BlockFunctionTypes.Block76h: return Pages.BlockSetting76h.GetPreviousLosicalOperationString(this);
                    default: return string.Empty;
                }
            }
        }

        /// <summary>条件不成立時に移行する次ブロック（条件分岐のみ）</summary>
        public string NextBlock
        {
            get
            {
                // Only the 0Ah to 0Dh types can show a next block, and only when their page's
                // CanGoNext accepts this item. The text then comes from BlockItemsSelections for
                // this block's number.
                switch (Type)
                {
                    case BlockFunctionTypes.Block0Ah:
                    case BlockFunctionTypes.Block0Bh:
                    case BlockFunctionTypes.Block0Ch:
                    case BlockFunctionTypes.Block0Dh:
                        return Pages.BlockSetting0Ah.CanGoNext(this) ? BlockItemsSelections.Instance.NextBlocks(No) : string.Empty;
                    default: return string.Empty;
                }
            }
        }

        /// <summary>設定に警告があるか</summary>
        public bool Warning
        {
            get
            {
                // Types without a check here never warn: Empty, 05h, 07h, 08h, 60h to 62h, 73h,
                // 74h and unsupported blocks.
                switch (Type)
                {
                    case BlockFunctionTypes.Block01h: return Pages.BlockSetting01h.GetWarning(this);
                    case BlockFunctionTypes.Block02h: return Pages.BlockSetting02h.GetWarning(this);
                    case BlockFunctionTypes.Block03h: return Pages.BlockSetting03h.GetWarning(this);
                    case BlockFunctionTypes.Block04h: return Pages.BlockSetting04h.GetWarning(this);
                    case BlockFunctionTypes.Block06h: return Pages.BlockSetting06h.GetWarning(this);
                    case BlockFunctionTypes.Block09h: return Pages.BlockSetting09h.GetWarning(this);
                    case BlockFunctionTypes.Block0Ah:
                    case BlockFunctionTypes.Block0Bh:
                    case BlockFunctionTypes.Block0Ch:
                    case BlockFunctionTypes.Block0Dh: return Pages.BlockSetting0Ah.GetWarning(this);
                    case BlockFunctionTypes.Block70h: return Pages.BlockSetting70h.GetWarning(this);
                    case BlockFunctionTypes.Block71h: return Pages.BlockSetting71h.GetWarning(this);
                    case BlockFunctionTypes.Block72h: return Pages.BlockSetting72h.GetWarning(this);
                    case BlockFunctionTypes.Block75h: return Pages.BlockSetting75h.GetWarning(this);
                    case BlockFunctionTypes.Block76h: return Pages.BlockSetting76h.GetWarning(this);
                    default: return false;
                }
            }
        }

        /// <summary>コピー元として選ばれているか</summary>
        public bool IsCopy
        {
            get => isCopy;
            // Every set raises the change notification even when the value is unchanged, as do the
            // other setters below.
            set { isCopy = value; OnPropertyChanged(() => IsCopy); }
        }

        /// <summary>モニタ中の実行ブロックの印</summary>
        public Visibility IsCurrent
        {
            // Backed by a bool, so only Visible counts as set. Assigning Hidden clears the marker,
            // and the property then reads back as Collapsed.
            get => isCurrent ? Visibility.Visible : Visibility.Collapsed;
            set { isCurrent = value == Visibility.Visible; OnPropertyChanged(() => IsCurrent); }
        }

        public string BgColor
        {
            get => bgColor;
            set { bgColor = value; OnPropertyChanged(() => BgColor); }
        }

        public string Color
        {
            get => color;
            set { color = value; OnPropertyChanged(() => Color); }
        }

        public string FontWeight
        {
            get => fontWeight;
            set { fontWeight = value; OnPropertyChanged(() => FontWeight); }
        }

        /// <summary>右クリックメニューの挿入項目の文言</summary>
        public string RightClickInsert
        {
            get => rightClickInsert;
            set { rightClickInsert = value; OnPropertyChanged(() => RightClickInsert); }
        }

        /// <summary>ブロック内容の変更を通知</summary>
        public void ParameterChanged()
        {
            // Every displayed value is computed from Block on read with no stored copy, so after
            // any change to the block all bindings must be told at once. ClearAs and CopyTo call
            // this after writing the block.
            RaiseAllPropertyChanged();
        }

        /// <summary>警告表示の更新を通知</summary>
        public void WarningChanged()
        {
            // Refreshes only Warning, leaving the other bindings untouched.
            OnPropertyChanged(() => Warning);
        }

        /// <summary>指定した種別の初期値にする</summary>
        public void ClearAs(BlockFunctionTypes type)
        {
            // The model is reset first so that the refresh raised next reads the cleared block;
            // swapping the two lines would refresh with the old contents.
            Block.ClearAs(type);
            ParameterChanged();
        }

        /// <summary>ブロックの内容（番号以外）を dest に写す</summary>
        public void CopyTo(BlockItem dest)
        {
            // Assigns First and Second from this block to dest's. Only dest is refreshed, since
            // this item does not change.
            dest.Block.First = Block.First;
            dest.Block.Second = Block.Second;
            dest.ParameterChanged();
        }

        /// <summary>
        /// Keeps this block's references to other blocks pointing at the same blocks after count
        /// blocks are inserted (count &gt; 0) or one is deleted (count &lt; 0) at index: a reference
        /// behind a deleted block, or at or behind an inserted one, moves with it.
        /// </summary>
        public void IndexChanged(int index, int count)
        {
            // Only types that hold a block reference are adjusted: 09h and 0Ah to 0Dh in Arg2_4,
            // 70h in Arg7_Byte2 and Arg6, 71h in Arg2_4 and Arg6, and 72h, 75h and 76h in Arg6.
            // Because Type depends on the current block version, a block whose code that version
            // does not offer counts as unsupported and is not shifted.
            switch (Type)
            {
                case BlockFunctionTypes.Block09h:
                case BlockFunctionTypes.Block0Ah:
                case BlockFunctionTypes.Block0Bh:
                case BlockFunctionTypes.Block0Ch:
                case BlockFunctionTypes.Block0Dh:
                    // Shift works in int, so each result is cast back to the width of the field it
                    // came from.
                    Block.Arg2_4 = (ushort)Shift(Block.Arg2_4, index, count);
                    break;
                case BlockFunctionTypes.Block70h:
                    Block.Arg7_Byte2 = (byte)Shift(Block.Arg7_Byte2, index, count);
                    Block.Arg6 = (byte)Shift(Block.Arg6, index, count);
                    break;
                case BlockFunctionTypes.Block71h:
                    Block.Arg2_4 = (ushort)Shift(Block.Arg2_4, index, count);
                    Block.Arg6 = (byte)Shift(Block.Arg6, index, count);
                    break;
                case BlockFunctionTypes.Block72h:
                case BlockFunctionTypes.Block75h:
                case BlockFunctionTypes.Block76h:
                    Block.Arg6 = (byte)Shift(Block.Arg6, index, count);
                    break;
            }
        }

        /// <summary>
        /// Example, inserting two blocks at 5 (count 2): reference 4 stays 4, 5 becomes 7 and 6
        /// becomes 8. Deleting block 5 (count -1): 6 becomes 5 and 4 stays, while 5 itself stays 5,
        /// so a reference to the deleted block now names the block that moved into its place. A
        /// count of zero changes nothing.
        /// </summary>
        private static int Shift(int reference, int index, int count)
        {
            if (reference > index || (count > 0 && reference == index))
            {
                return reference + count;
            }
            return reference;
        }

        /// <summary>
        /// The page's getters are passed in slot order, so slot n calls the nth getter with this
        /// item.
        /// </summary>
        private string GetParam(int n)
        {
            switch (Type)
            {
                case BlockFunctionTypes.Block01h: return Pick(n, Pages.BlockSetting01h.GetParam1, Pages.BlockSetting01h.GetParam2, Pages.BlockSetting01h.GetParam3, Pages.BlockSetting01h.GetParam4);
                case BlockFunctionTypes.Block02h: return Pick(n, Pages.BlockSetting02h.GetParam1, Pages.BlockSetting02h.GetParam2, Pages.BlockSetting02h.GetParam3, Pages.BlockSetting02h.GetParam4);
                case BlockFunctionTypes.Block03h: return Pick(n, Pages.BlockSetting03h.GetParam1, Pages.BlockSetting03h.GetParam2, Pages.BlockSetting03h.GetParam3, Pages.BlockSetting03h.GetParam4);
                case BlockFunctionTypes.Block04h: return Pick(n, Pages.BlockSetting04h.GetParam1, Pages.BlockSetting04h.GetParam2, Pages.BlockSetting04h.GetParam3, Pages.BlockSetting04h.GetParam4);
                case BlockFunctionTypes.Block05h: return Pick(n, Pages.BlockSetting05h.GetParam1, Pages.BlockSetting05h.GetParam2, Pages.BlockSetting05h.GetParam3, Pages.BlockSetting05h.GetParam4);
                case BlockFunctionTypes.Block06h: return Pick(n, Pages.BlockSetting06h.GetParam1, Pages.BlockSetting06h.GetParam2, Pages.BlockSetting06h.GetParam3, Pages.BlockSetting06h.GetParam4);
                case BlockFunctionTypes.Block07h: return Pick(n, Pages.BlockSetting07h.GetParam1, Pages.BlockSetting07h.GetParam2, Pages.BlockSetting07h.GetParam3, Pages.BlockSetting07h.GetParam4);
                case BlockFunctionTypes.Block08h: return Pick(n, Pages.BlockSetting08h.GetParam1, Pages.BlockSetting08h.GetParam2, Pages.BlockSetting08h.GetParam3, Pages.BlockSetting08h.GetParam4, Pages.BlockSetting08h.GetParam5, Pages.BlockSetting08h.GetParam6);
                case BlockFunctionTypes.Block09h: return Pick(n, Pages.BlockSetting09h.GetParam1, Pages.BlockSetting09h.GetParam2, Pages.BlockSetting09h.GetParam3, Pages.BlockSetting09h.GetParam4);
                case BlockFunctionTypes.Block60h: return Pick(n, Pages.BlockSetting60h.GetParam1, Pages.BlockSetting60h.GetParam2, Pages.BlockSetting60h.GetParam3, Pages.BlockSetting60h.GetParam4);
                case BlockFunctionTypes.Block61h: return Pick(n, Pages.BlockSetting61h.GetParam1, Pages.BlockSetting61h.GetParam2, Pages.BlockSetting61h.GetParam3, Pages.BlockSetting61h.GetParam4);
                case BlockFunctionTypes.Block62h: return Pick(n, Pages.BlockSetting62h.GetParam1, Pages.BlockSetting62h.GetParam2, Pages.BlockSetting62h.GetParam3, Pages.BlockSetting62h.GetParam4);
                case BlockFunctionTypes.Block70h: return Pick(n, Pages.BlockSetting70h.GetParam1, Pages.BlockSetting70h.GetParam2, Pages.BlockSetting70h.GetParam3, Pages.BlockSetting70h.GetParam4);
                case BlockFunctionTypes.Block71h: return Pick(n, Pages.BlockSetting71h.GetParam1, Pages.BlockSetting71h.GetParam2, Pages.BlockSetting71h.GetParam3, Pages.BlockSetting71h.GetParam4);
                case BlockFunctionTypes.Block72h: return Pick(n, Pages.BlockSetting72h.GetParam1, Pages.BlockSetting72h.GetParam2, Pages.BlockSetting72h.GetParam3, Pages.BlockSetting72h.GetParam4);
                case BlockFunctionTypes.Block73h: return Pick(n, Pages.BlockSetting73h.GetParam1, Pages.BlockSetting73h.GetParam2, Pages.BlockSetting73h.GetParam3, Pages.BlockSetting73h.GetParam4);
                case BlockFunctionTypes.Block74h: return Pick(n, Pages.BlockSetting74h.GetParam1, Pages.BlockSetting74h.GetParam2, Pages.BlockSetting74h.GetParam3, Pages.BlockSetting74h.GetParam4, Pages.BlockSetting74h.GetParam5, Pages.BlockSetting74h.GetParam6);
                case BlockFunctionTypes.Block75h: return Pick(n, Pages.BlockSetting75h.GetParam1, Pages.BlockSetting75h.GetParam2, Pages.BlockSetting75h.GetParam3, Pages.BlockSetting75h.GetParam4);
                case BlockFunctionTypes.Block76h: return Pick(n, Pages.BlockSetting76h.GetParam1, Pages.BlockSetting76h.GetParam2, Pages.BlockSetting76h.GetParam3, Pages.BlockSetting76h.GetParam4);
                default: return string.Empty;
            }
        }

        /// <summary>
        /// n is 1-based and must be at least 1; Param1 to Param6 only pass 1 to 6. An n above the
        /// number of getters gives an empty string.
        /// </summary>
        private string Pick(int n, params System.Func<BlockItem, string>[] getters)
            => n <= getters.Length ? getters[n - 1](this) : string.Empty;

        private string GetParamTitle(int n)
        {
            switch (Type)
            {
                case BlockFunctionTypes.Block01h: return PickTitle(n, Pages.BlockSetting01h.GetParamTitle1, Pages.BlockSetting01h.GetParamTitle2, Pages.BlockSetting01h.GetParamTitle3, Pages.BlockSetting01h.GetParamTitle4);
                case BlockFunctionTypes.Block02h: return PickTitle(n, Pages.BlockSetting02h.GetParamTitle1, Pages.BlockSetting02h.GetParamTitle2, Pages.BlockSetting02h.GetParamTitle3, Pages.BlockSetting02h.GetParamTitle4);
                case BlockFunctionTypes.Block03h: return PickTitle(n, Pages.BlockSetting03h.GetParamTitle1, Pages.BlockSetting03h.GetParamTitle2, Pages.BlockSetting03h.GetParamTitle3, Pages.BlockSetting03h.GetParamTitle4);
                case BlockFunctionTypes.Block04h: return PickTitle(n, Pages.BlockSetting04h.GetParamTitle1, Pages.BlockSetting04h.GetParamTitle2, Pages.BlockSetting04h.GetParamTitle3, Pages.BlockSetting04h.GetParamTitle4);
                case BlockFunctionTypes.Block05h: return PickTitle(n, Pages.BlockSetting05h.GetParamTitle1, Pages.BlockSetting05h.GetParamTitle2, Pages.BlockSetting05h.GetParamTitle3, Pages.BlockSetting05h.GetParamTitle4);
                case BlockFunctionTypes.Block06h: return PickTitle(n, Pages.BlockSetting06h.GetParamTitle1, Pages.BlockSetting06h.GetParamTitle2, Pages.BlockSetting06h.GetParamTitle3, Pages.BlockSetting06h.GetParamTitle4);
                case BlockFunctionTypes.Block07h: return PickTitle(n, Pages.BlockSetting07h.GetParamTitle1, Pages.BlockSetting07h.GetParamTitle2, Pages.BlockSetting07h.GetParamTitle3, Pages.BlockSetting07h.GetParamTitle4);
                case BlockFunctionTypes.Block08h: return PickTitle(n, Pages.BlockSetting08h.GetParamTitle1, Pages.BlockSetting08h.GetParamTitle2, Pages.BlockSetting08h.GetParamTitle3, Pages.BlockSetting08h.GetParamTitle4, Pages.BlockSetting08h.GetParamTitle5, Pages.BlockSetting08h.GetParamTitle6);
                case BlockFunctionTypes.Block09h: return PickTitle(n, Pages.BlockSetting09h.GetParamTitle1, Pages.BlockSetting09h.GetParamTitle2, Pages.BlockSetting09h.GetParamTitle3, Pages.BlockSetting09h.GetParamTitle4);
                case BlockFunctionTypes.Block60h: return PickTitle(n, Pages.BlockSetting60h.GetParamTitle1, Pages.BlockSetting60h.GetParamTitle2, Pages.BlockSetting60h.GetParamTitle3, Pages.BlockSetting60h.GetParamTitle4);
                case BlockFunctionTypes.Block61h: return PickTitle(n, Pages.BlockSetting61h.GetParamTitle1, Pages.BlockSetting61h.GetParamTitle2, Pages.BlockSetting61h.GetParamTitle3, Pages.BlockSetting61h.GetParamTitle4);
                case BlockFunctionTypes.Block62h: return PickTitle(n, Pages.BlockSetting62h.GetParamTitle1, Pages.BlockSetting62h.GetParamTitle2, Pages.BlockSetting62h.GetParamTitle3, Pages.BlockSetting62h.GetParamTitle4);
                case BlockFunctionTypes.Block70h: return PickTitle(n, Pages.BlockSetting70h.GetParamTitle1, Pages.BlockSetting70h.GetParamTitle2, Pages.BlockSetting70h.GetParamTitle3, Pages.BlockSetting70h.GetParamTitle4);
                case BlockFunctionTypes.Block71h: return PickTitle(n, Pages.BlockSetting71h.GetParamTitle1, Pages.BlockSetting71h.GetParamTitle2, Pages.BlockSetting71h.GetParamTitle3, Pages.BlockSetting71h.GetParamTitle4);
                case BlockFunctionTypes.Block72h: return PickTitle(n, Pages.BlockSetting72h.GetParamTitle1, Pages.BlockSetting72h.GetParamTitle2, Pages.BlockSetting72h.GetParamTitle3, Pages.BlockSetting72h.GetParamTitle4);
                case BlockFunctionTypes.Block73h: return PickTitle(n, Pages.BlockSetting73h.GetParamTitle1, Pages.BlockSetting73h.GetParamTitle2, Pages.BlockSetting73h.GetParamTitle3, Pages.BlockSetting73h.GetParamTitle4);
                case BlockFunctionTypes.Block74h: return PickTitle(n, Pages.BlockSetting74h.GetParamTitle1, Pages.BlockSetting74h.GetParamTitle2, Pages.BlockSetting74h.GetParamTitle3, Pages.BlockSetting74h.GetParamTitle4, Pages.BlockSetting74h.GetParamTitle5, Pages.BlockSetting74h.GetParamTitle6);
                case BlockFunctionTypes.Block75h: return PickTitle(n, Pages.BlockSetting75h.GetParamTitle1, Pages.BlockSetting75h.GetParamTitle2, Pages.BlockSetting75h.GetParamTitle3, Pages.BlockSetting75h.GetParamTitle4);
                case BlockFunctionTypes.Block76h: return PickTitle(n, Pages.BlockSetting76h.GetParamTitle1, Pages.BlockSetting76h.GetParamTitle2, Pages.BlockSetting76h.GetParamTitle3, Pages.BlockSetting76h.GetParamTitle4);
                default: return string.Empty;
            }
        }

        /// <summary>
        /// Same 1-based slot choice as Pick, but static, since titles need no item.
        /// </summary>
        private static string PickTitle(int n, params System.Func<string>[] getters)
            => n <= getters.Length ? getters[n - 1]() : string.Empty;
    }
}
