/*
 * Edits a jump block: the target is stored in Arg2_4 as an index into a shared list of block
 * names, and a warning is computed when that index does not point at a block that may be jumped
 * to. UpdateBlockItem refreshes the shared name list before swapping the item, so JumpTo reads the
 * index against the current names. MoveToJumpBlockCommand raises MoveToBlock with the stored index
 * for whatever subscriber handles it. The static methods give the summary text, which is all empty
 * here, and the warning state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using BlockEditor2.Attributes;
using BlockEditor2.Common;
using BlockEditor2.Model;
using BlockEditor2.Properties;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting09h : PageVMBase
    {
        /// <summary>
        /// Carries the target index from Arg2_4, and with no subscribers the command does nothing.
        /// </summary>
        public event Action<int> MoveToBlock = null;

        public BlockSetting09h()
        {
            this.MoveToJumpBlockCommand = new DelegateCommand(this.MoveToJumpBlockCommandExec);
        }

        public DelegateCommand MoveToJumpBlockCommand { get; private set; }

        private BlockItem currentItem;

        public bool StopThisBlock
        {
            get
            {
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
                UndoManager.Instance.Do(this.currentItem);
                if (value)
                {
                    this.currentItem.Block.Arg5_H = 0;
                }
                else
                {
                    this.currentItem.Block.Arg5_H = 1;
                }
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.StopThisBlock);
            }
        }

        /// <summary>
        /// Only Async is offered on this page.
        /// </summary>
        public List<RunTypes> RunTypeItems => new List<RunTypes>() { RunTypes.Async };
        
        public RunTypes RunType
        {
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)value;
                this.OnPropertyChanged(() => this.RunType);
            }
        }
        public List<string> BlockItems
        {
            get
            {
                return BlockItemsSelections.Instance.Blocks;
            }
        }
        public string JumpTo
        {
            get
            {
                // The stored index selects a name from the shared list, so the list and the index
                // must refer to the same ordering of blocks.
                return this.BlockItems[this.currentItem.Block.Arg2_4];
            }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                // Saves the chosen name's position in the list, not the name itself.
                this.currentItem.Block.Arg2_4 = (byte)this.BlockItems.IndexOf(value);
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => JumpTo);
                // The warning depends on Arg2_4, so it is raised with JumpTo.
                this.OnPropertyChanged(() => JumpToError);
            }
        }
        public string JumpToError
        {
            get
            {
                return GetWarningString(this.currentItem);
            }
        }

        /// <summary>
        /// This block has no summary values, and every slot is empty.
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


        public static bool GetWarning(BlockItem item)
        {
            return (GetWarningString(item) != string.Empty);
        }

        public static string GetWarningString(BlockItem item)
        {
            List<Block> blocks = BlockEditorManager.Instance.Params.Blocks;
            ushort jump = item.Block.Arg2_4;

            // The block codes allowed for the editor's current block version.
            List<BlockItem.BlockFunctionTypes> blockcheck = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];

            // The count check runs first, so an out-of-range index, say 7 with only 5 blocks,
            // returns the message without indexing blocks. Otherwise the target's code must appear
            // in the supported list.
            if (jump >= blocks.Count || blockcheck.Any(b => blocks[jump].Code == (byte)b) == false)
            {
                // Jump Blockに指定することの出来ないものをJump Blockに指定していた時に、警告アイコンを表示する。
                return Resources.MsgErrorJumpBlockInvalid;
            }
            else
            {
                // Even a supported code is rejected when it is one of these four.
                switch (blocks[jump].Code)
                {
                    case 0x00:
                    case 0x72:
                    case 0x73:
                    case 0x76:
                        return Resources.MsgErrorJumpBlockInvalid;
                    default:
                        return string.Empty;
                }
            }
        }

        public void UpdateBlockItem(BlockItem selected)
        {
            // Refreshing first means JumpTo and the warning read against the current block names
            // once the notifications fire.
            BlockItemsSelections.Instance.UpdateBlocks();
            this.currentItem = selected;

            this.RaiseAllPropertyChanged();
        }

        public override void ParameterChanged()
        {
            this.RaiseAllPropertyChanged();
        }

        public void MoveToJumpBlockCommandExec()
        {
            // Passes the stored index to subscribers, not the name.
            MoveToBlock?.Invoke(this.currentItem.Block.Arg2_4);
        }

        private void ValuesChanged()
        {
            this.OnPropertyChanged(() => RunType);
        }
    }
}
