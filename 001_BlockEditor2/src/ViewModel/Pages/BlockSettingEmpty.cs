/*
 * Backs a settings page that turns the current block item into one of twenty block function types.
 * Each type has a paired command. Its execute half hands the item to the undo manager, calls
 * ClearAs with the chosen type, asks the BlockItemsSelections singleton to refresh its blocks and
 * then raises UpdateBlockType. Its can-execute half enables the command only when the editor's
 * current block version lists that type in BlockItem.SupportedBlocks. The item acted on is
 * whatever UpdateBlockItem last stored, so that call must come before any execute method runs.
 */
using BlockEditor2.Common;
using BlockEditor2.Model;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.TextFormatting;
using System.Xaml.Schema;

namespace BlockEditor2.ViewModel.Pages
{
    /// <summary>
    /// Every selection command reads and writes the single currentItem field, so one instance acts
    /// on one item at a time, and switching items goes through UpdateBlockItem.
    /// </summary>
    public class BlockSettingEmpty : PageVMBase
    {
        /// <summary>
        /// Raised last in every execute method, after the item and the block list have both been
        /// updated, so handlers see the new type. The null-conditional invoke means running a
        /// command with no subscriber is fine.
        /// </summary>
        public event Action UpdateBlockType = null;

        /// <summary>
        /// Builds all twenty commands up front. The properties have private setters, so these are
        /// the only command instances the view can bind to.
        /// </summary>
        public BlockSettingEmpty()
        {
            // Each command pairs one execute method with the can-execute check for the same type
            // code. Pairing an execute with another type's check would enable a button that runs a
            // type the current version does not list.
            Select01hCommand = new DelegateCommand(Select01hCommandExec, CanExecuteSelect01hCommand);

            Select02hCommand = new DelegateCommand(Select02hCommandExec, CanExecuteSelect02hCommand);

            Select03hCommand = new DelegateCommand(Select03hCommandExec, CanExecuteSelect03hCommand);

            Select04hCommand = new DelegateCommand(Select04hCommandExec, CanExecuteSelect04hCommand);

            Select05hCommand = new DelegateCommand(Select05hCommandExec, CanExecuteSelect05hCommand);

            Select06hCommand = new DelegateCommand(Select06hCommandExec, CanExecuteSelect06hCommand);

            Select07hCommand = new DelegateCommand(Select07hCommandExec, CanExecuteSelect07hCommand);

            Select08hCommand = new DelegateCommand(Select08hCommandExec, CanExecuteSelect08hCommand);

            Select09hCommand = new DelegateCommand(Select09hCommandExec, CanExecuteSelect09hCommand);

            Select0AhCommand = new DelegateCommand(Select0AhCommandExec, CanExecuteSelect0AhCommand);

            // The codes jump from 0Ah to 60h and from 62h to 70h; only the codes written here have
            // commands on this page.
            Select60hCommand = new DelegateCommand(Select60hCommandExec, CanExecuteSelect60hCommand);

            Select61hCommand = new DelegateCommand(Select61hCommandExec, CanExecuteSelect61hCommand);

            Select62hCommand = new DelegateCommand(Select62hCommandExec, CanExecuteSelect62hCommand);

            Select70hCommand = new DelegateCommand(Select70hCommandExec, CanExecuteSelect70hCommand);

            Select71hCommand = new DelegateCommand(Select71hCommandExec, CanExecuteSelect71hCommand);

            Select72hCommand = new DelegateCommand(Select72hCommandExec, CanExecuteSelect72hCommand);

            Select73hCommand = new DelegateCommand(Select73hCommandExec, CanExecuteSelect73hCommand);

            Select74hCommand = new DelegateCommand(Select74hCommandExec, CanExecuteSelect74hCommand);

            Select75hCommand = new DelegateCommand(Select75hCommandExec, CanExecuteSelect75hCommand);

            Select76hCommand = new DelegateCommand(Select76hCommandExec, CanExecuteSelect76hCommand);
        }

        #region

        /// <summary>
        /// Bound from the view and settable only inside the class, so outside code cannot swap in a
        /// command with a different check.
        /// </summary>
        public DelegateCommand Select01hCommand { get; private set; }
        public DelegateCommand Select02hCommand { get; private set; }
        public DelegateCommand Select03hCommand { get; private set; }
        public DelegateCommand Select04hCommand { get; private set; }
        public DelegateCommand Select05hCommand { get; private set; }
        public DelegateCommand Select06hCommand { get; private set; }
        public DelegateCommand Select07hCommand { get; private set; }
        public DelegateCommand Select08hCommand { get; private set; }
        public DelegateCommand Select09hCommand { get; private set; }
        public DelegateCommand Select0AhCommand { get; private set; }
        public DelegateCommand Select60hCommand { get; private set; }
        public DelegateCommand Select61hCommand { get; private set; }
        public DelegateCommand Select62hCommand { get; private set; }
        public DelegateCommand Select70hCommand { get; private set; }
        public DelegateCommand Select71hCommand { get; private set; }
        public DelegateCommand Select72hCommand { get; private set; }
        public DelegateCommand Select73hCommand { get; private set; }
        public DelegateCommand Select74hCommand { get; private set; }
        public DelegateCommand Select75hCommand { get; private set; }
        public DelegateCommand Select76hCommand { get; private set; }
        #endregion

        /// <summary>
        /// Does no work here. The can-execute checks read the block version afresh on every call
        /// rather than caching anything when parameters change.
        /// </summary>
        public override void ParameterChanged()
        {
            
        }

        /// <summary>
        /// The item the commands act on. It is null until UpdateBlockItem is first called, and any
        /// execute method run while it is null throws NullReferenceException at the ClearAs call.
        /// </summary>
        BlockItem currentItem;

        #region

        public void Select01hCommandExec()
        {
            // Handed to the undo manager before ClearAs runs, so whatever the undo manager takes
            // from it reflects the item before the type change. Swapping these two lines would
            // give it the already-changed item.
            UndoManager.Instance.Do(currentItem);
            // This method passes nothing but the target type; any reset of the item's contents for
            // the new type happens inside ClearAs.
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block01h);
            // Runs before the event, so handlers of UpdateBlockType that read the selection list
            // see it already refreshed.
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        /// <summary>
        /// Decides whether the 01h command is enabled. Nothing is cached, so a change of
        /// BlockEditorManager.Instance.BlockVersion is reflected the next time the command
        /// evaluates this check.
        /// </summary>
        public bool CanExecuteSelect01hCommand()
        {
            // A version with no entry in SupportedBlocks disables every command on this page,
            // since all twenty checks take this same false path.
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                // The indexer runs only after ContainsKey succeeds for the same expression, so a
                // missing version never reaches it and no KeyNotFoundException is thrown.
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                // Any stops at the first match, and duplicates in the list change nothing.
                // Example: if the version's list holds Block01h and Block60h, this returns true
                // and so does the 60h check, while the other eighteen checks return false.
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block01h);
            }
            return false;
        }


        /// <summary>
        /// Same sequence as the 01h command with Block02h. The order of undo, ClearAs, block
        /// refresh and event is the same in all twenty execute methods.
        /// </summary>
        public void Select02hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block02h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect02hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block02h);
            }
            return false;
        }

        /// <summary>
        /// Picks Block03h. Like the others it does not consult its own can-execute check, so a
        /// direct call runs even when the current version does not list this type.
        /// </summary>
        public void Select03hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block03h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect03hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block03h);
            }
            return false;
        }

        public void Select04hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block04h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        /// <summary>
        /// Enabled only while the current version's supported list contains Block04h; a version
        /// whose list holds just Block05h and Block06h leaves this false.
        /// </summary>
        public bool CanExecuteSelect04hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block04h);
            }
            return false;
        }


        public void Select05hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block05h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect05hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block05h);
            }
            return false;
        }


        /// <summary>
        /// Switches the item to Block06h. The event fires once per call even if the item already
        /// had this type, since nothing compares the old and new types.
        /// </summary>
        public void Select06hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block06h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect06hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block06h);
            }
            return false;
        }


        public void Select07hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block07h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect07hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block07h);
            }
            return false;
        }


        public void Select08hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block08h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect08hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block08h);
            }
            return false;
        }


        /// <summary>
        /// Type 09h selection. It uses the item stored at the time of the call, so an
        /// UpdateBlockItem between two commands makes them act on different items.
        /// </summary>
        public void Select09hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block09h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect09hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block09h);
            }
            return false;
        }




        public void Select0AhCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block0Ah);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        /// <summary>
        /// Reads the same static map as every other check, so editing a version's entry in
        /// SupportedBlocks changes which of these buttons it enables with no edit in this class.
        /// </summary>
        public bool CanExecuteSelect0AhCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block0Ah);
            }
            return false;
        }



        /// <summary>
        /// First of the 60h group. It follows the same four steps as the low codes; only the enum
        /// value passed to ClearAs differs.
        /// </summary>
        public void Select60hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block60h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect60hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block60h);
            }
            return false;
        }



        public void Select61hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block61h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect61hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block61h);
            }
            return false;
        }



        public void Select62hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block62h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect62hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block62h);
            }
            return false;
        }



        /// <summary>
        /// Starts the group of seven commands for codes 70h through 76h.
        /// </summary>
        public void Select70hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block70h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect70hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block70h);
            }
            return false;
        }

        public void Select71hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block71h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect71hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block71h);
            }
            return false;
        }



        public void Select72hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block72h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect72hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block72h);
            }
            return false;
        }



        public void Select73hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block73h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect73hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block73h);
            }
            return false;
        }


        public void Select74hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block74h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect74hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block74h);
            }
            return false;
        }

        /// <summary>
        /// Switches the item to Block75h. Each call hands the item to the undo manager once, so
        /// running two type commands in a row makes two separate calls to Do.
        /// </summary>
        public void Select75hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block75h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        public bool CanExecuteSelect75hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block75h);
            }
            return false;
        }



        /// <summary>
        /// Last command. A new type code here needs a property, a constructor line, and an execute
        /// and can-execute pair like this one.
        /// </summary>
        public void Select76hCommandExec()
        {
            UndoManager.Instance.Do(currentItem);
            currentItem.ClearAs(BlockItem.BlockFunctionTypes.Block76h);
            BlockItemsSelections.Instance.UpdateBlocks();
            UpdateBlockType?.Invoke();
        }
        /// <summary>
        /// Example: if the version's list holds only Block70h through Block76h, this and the six
        /// other 7xh checks return true and the thirteen others return false.
        /// </summary>
        public bool CanExecuteSelect76hCommand()
        {
            if (BlockItem.SupportedBlocks.ContainsKey(BlockEditorManager.Instance.BlockVersion))
            {
                var dataArray = BlockItem.SupportedBlocks[BlockEditorManager.Instance.BlockVersion];
                return dataArray.Any(b => b == BlockItem.BlockFunctionTypes.Block76h);
            }
            return false;
        }
        #endregion

        /// <summary>
        /// Sets which item the page edits. Callers pass the newly selected item before the page's
        /// commands are used on it.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            // A null argument is stored as is, and the execute methods then fail at ClearAs until
            // a real item is given.
            currentItem = selected;
            // Raises change notification for the page's properties so bindings re-read them after
            // the item switch.
            RaiseAllPropertyChanged();
        }
    }
}
