/*
 * Exposes the block editor's data to the window: blocks, parameters and pin configurations held by
 * BlockEditorManager are wrapped in observable BlockItem, ParameterItem and PinItem collections,
 * and commands cover editing, file and amplifier operations. Selecting a block drives most of it:
 * the SelectedBlockItem setter rebuilds the parameter list, points CurrentPageVm at the matching
 * settings page, records the number for Prev/Next navigation and refreshes button states. Delete,
 * insert and paste take an UndoManager snapshot first, change block contents in place inside a
 * fixed-length list, then call UpdateBlocks so the page and every item refresh. Dialogs, splash
 * screens, guides, scrolling and closing are requested from the view through events rather than
 * shown here. While OnMonitoring is true, MonitorManager updates highlight the running block and
 * pin states, and the editing and file commands are disabled.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Threading.Tasks;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using BlockEditor2.ViewModel.Pages;
using Microsoft.Win32;
using System.Windows;
using DelegateCommand = BlockEditor2.Common.DelegateCommand;
using SolveRex.ViewModel;
using static SolveRex.MessageDialog;
using System.IO;
using System.ComponentModel;
using ConetCommon.Utilities.Helpers;
using BlockEditor2.ViewModel.Dialogs;
using System.Globalization;

namespace BlockEditor2.ViewModel
{
    public class BlockEditorWindowVm : ViewModelBase
    {
        /// <summary>
        /// Delay in milliseconds passed to Task.Delay by ShowSplashDialogForWait and
        /// CloseSplashDialogForWait, so a splash stays up at least this long around an operation.
        /// </summary>
        private const int WaitTime = 1000;
        
        /// <summary>
        /// The view model raises these to ask the view for dialogs, splashes, guides, list
        /// positioning or closing; with no subscriber each request is dropped.
        /// </summary>
        public event EventHandler<IDialogVm> ShowDialogWindowEvent;
        /// <summary>
        /// The handler must show the dialog synchronously and store the user's choice in
        /// ShowMessageArgs.Result, because ShowMessageDialog reads Result right after Invoke
        /// returns.
        /// </summary>
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;
        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<BlockItem> SetBlockListBoxScrollPositionEvent;
        public event EventHandler<string> ShowGuideEvent;
        public event EventHandler<ObservableCollection<BlockItem>> SetReferrerBlockItemsSourceEvent;
        /// <summary>
        /// SelectBlockItem raises the anchor event and then the scroll-position event for the same
        /// item.
        /// </summary>
        public event EventHandler<BlockItem> SetBlockListBoxAnchorItemEvent;

        public BlockEditorWindowVm()
        {
            // In the designer no manager data exists, so one sample item cleared as Block01h gives
            // the block list something to render.
            if (DesignerProperties.GetIsInDesignMode(new DependencyObject()))
            {
                BlockItem item = new BlockItem(new Model.Block());
                item.ClearAs(BlockItem.BlockFunctionTypes.Block01h);
                BlockItems.Add(item);
            }

            //Command初期化
            SelectedBlockItemChangedCommand = new DelegateCommand(SelectedBlockItemChangedCommandExec);
            // Commands built with a second delegate are enabled only while that predicate returns
            // true; their state is refreshed through RaiseCanExecuteChanged in
            // UpdateButtonEnabled, NotifyAmpState and the OnMonitoring setter.
            BlockItemDoubleClickCommand = new DelegateCommand(BlockItemDoubleClickCommandExec);
            BlockItemDeleteCommand = new DelegateCommand(BlockItemDeleteCommandExec, CanBlockItemDeleteCommandExec);
            // Delete-as-empty uses the delete predicate, so both are enabled under the same
            // conditions.
            BlockItemDeleteEmptyCommand = new DelegateCommand(BlockItemDeleteEmptyCommandExcec, CanBlockItemDeleteCommandExec);
            BlockItemInsertCommand = new DelegateCommand(BlockItemInsertCommandExec, CanBlockItemInsertCommandExec);
            BlockItemCopyCommand = new DelegateCommand(BlockItemCopyCommandExec, CanBlockItemCopyCommandExec);
            BlockItemPasteCommand = new DelegateCommand(BlockItemPasteCommandExec, CanBlockItemPasteCommandExec);
            BlockItemCancelCommand = new DelegateCommand(BlockItemCancelCommandExec);
            UndoCommand = new DelegateCommand(UndoCommandExec, CanUndoCommandExec);
            RedoCommand = new DelegateCommand(RedoCommandExec, CanRedoCommandExec);
            PrevCommand = new DelegateCommand(PrevCommandExec, CanPrevCommandExec);
            NextCommand = new DelegateCommand(NextCommandExec, CanNextCommandExec);
            ShowReferrerBlockCommand = new DelegateCommand(ShowReferrerBlockCommandExec);
            ShowHelpCommand = new DelegateCommand(ShowHelpCommandExec);
			OpenCommand = new DelegateCommand(OpenCommandExec, CanOpenCommandExec);
            SaveCommand = new DelegateCommand(SaveCommandExec, CanSaveCommandExec);
            CommentCommand = new DelegateCommand(CommentCommandExec, CanCommentCommandExec);
            ReadCommand = new DelegateCommand(ReadCommandExec, CanReadCommandExec);
            WriteCommand = new DelegateCommand(WriteCommandExec, CanWriteCommandExec);
            WriteEEPCommand = new DelegateCommand(WriteEEPCommandExec, CanWriteEEPCommandExec);
            ExitCommand = new DelegateCommand(ExitCommandExec, CanExitCommandExec);

            //ブロック編集画面を更新するイベントを登録
            PageBlockSettingEmpty.UpdateBlockType += SelectedBlockItemChangedCommandExec;
            // The page objects already exist here because property initializers run before the
            // constructor body. Handlers run in subscription order: after a type change on the
            // empty-block page, the selection handler first switches to the page for the new type,
            // then UpdateBlocks refreshes every item.
            PageBlockSettingEmpty.UpdateBlockType += UpdateBlocks;
            // After watch items change on the 72h or 76h page, every block re-evaluates its
            // warning.
            PageBlockSetting72h.UpdateWatchItems += UpdateWarnings;
            PageBlockSetting76h.UpdateWatchItems += UpdateWarnings;
            //Blockの移動を行うイベントを登録
            PageBlockSetting09h.MoveToBlock += SelectBlockItem;
            // SelectBlockItem treats the number a page sends as a position in BlockItems.
            PageBlockSetting0Ah.MoveToBlock += SelectBlockItem;
            PageBlockSetting70h.MoveToBlock += SelectBlockItem;
            PageBlockSetting71h.MoveToBlock += SelectBlockItem;
            PageBlockSetting72h.MoveToBlock += SelectBlockItem;
            PageBlockSetting75h.MoveToBlock += SelectBlockItem;
            PageBlockSetting76h.MoveToBlock += SelectBlockItem;
            //非対応ブロックの削除イベントを登録
            PageBlockSettingUnSupported.DeleteUnsupported += BlockItemDeleteCommandExec;

            //モニタイベント登録
            MonitorManager.Instance.Update += MonitorUpdateEvent;
			OnMonitoring = false;
		}

        /// <summary>
        /// The setter raises no notification; SelectedBlockItemChangedCommandExec raises
        /// PropertyChanged for it after switching pages. For a block type missing from that switch
        /// it keeps its previous value.
        /// </summary>
        public BlockEditor2.ViewModel.Pages.PageVMBase CurrentPageVm { get; set; } 
        /// <summary>
        /// Edits move contents between existing BlockItem instances instead of adding or removing
        /// entries. Delete, insert and paste use an item's No as its index here, so positions must
        /// keep matching block numbers.
        /// </summary>
        public ObservableCollection<BlockItem> BlockItems { get; private set; } = new ObservableCollection<BlockItem>();
        public ObservableCollection<ParameterItem> ParameterItems { get; private set; } = new ObservableCollection<ParameterItem>();
        /// <summary>
        /// Filled in PinsConfigs order; MonitorUpdateEvent pairs PinItems[i] with the i-th
        /// monitored pin state, so that order must be kept.
        /// </summary>
        public ObservableCollection<PinItem> PinItems { get; private set; } = new ObservableCollection<PinItem>();

        public DelegateCommand OpenCommand { get; private set; }
        public DelegateCommand SaveCommand { get; private set; }
        public DelegateCommand CommentCommand { get; private set; }
        public DelegateCommand ReadCommand { get; private set; }
        public DelegateCommand WriteCommand { get; private set; }
        public DelegateCommand WriteEEPCommand { get; private set; }
        public DelegateCommand ExitCommand { get; private set; }

        public DelegateCommand UndoCommand { get; private set; }
        public DelegateCommand RedoCommand { get; private set; }
        public DelegateCommand PrevCommand { get; private set; }
        public DelegateCommand NextCommand { get; private set; }
        public DelegateCommand ShowReferrerBlockCommand { get; private set; }
        public DelegateCommand ShowHelpCommand { get; private set; }

        public DelegateCommand SelectedBlockItemChangedCommand { get; private set; }
        public DelegateCommand BlockItemDoubleClickCommand { get; private set; }
        public DelegateCommand BlockItemRightClickCommand { get; private set; }
        public DelegateCommand BlockItemDeleteCommand { get; private set; }
        public DelegateCommand BlockItemDeleteEmptyCommand { get; private set; }
        public DelegateCommand BlockItemInsertCommand { get; private set; }
        public DelegateCommand BlockItemCopyCommand { get; private set; }
        public DelegateCommand BlockItemPasteCommand { get; private set; }
        public DelegateCommand BlockItemCancelCommand { get; private set; }

        /// <summary>
        /// One page view model per block type, created once and reused;
        /// SelectedBlockItemChangedCommandExec points CurrentPageVm at one of them and loads the
        /// selected item into it with UpdateBlockItem.
        /// </summary>
        private Pages.BlockSetting01h PageBlockSetting01h { get; set; } = new Pages.BlockSetting01h();
        private Pages.BlockSetting02h PageBlockSetting02h { get; set; } = new Pages.BlockSetting02h();
        private Pages.BlockSetting03h PageBlockSetting03h { get; set; } = new Pages.BlockSetting03h();
        private Pages.BlockSetting04h PageBlockSetting04h { get; set; } = new Pages.BlockSetting04h();
        private Pages.BlockSetting05h PageBlockSetting05h { get; set; } = new Pages.BlockSetting05h();
        private Pages.BlockSetting06h PageBlockSetting06h { get; set; } = new Pages.BlockSetting06h();
        private Pages.BlockSetting07h PageBlockSetting07h { get; set; } = new Pages.BlockSetting07h();
        private Pages.BlockSetting08h PageBlockSetting08h { get; set; } = new Pages.BlockSetting08h();
        private Pages.BlockSetting09h PageBlockSetting09h { get; set; } = new Pages.BlockSetting09h();
        private Pages.BlockSetting0Ah PageBlockSetting0Ah { get; set; } = new Pages.BlockSetting0Ah();
        private Pages.BlockSetting60h PageBlockSetting60h { get; set; } = new Pages.BlockSetting60h();
        private Pages.BlockSetting61h PageBlockSetting61h { get; set; } = new Pages.BlockSetting61h();
        private Pages.BlockSetting62h PageBlockSetting62h { get; set; } = new Pages.BlockSetting62h();
        private Pages.BlockSetting70h PageBlockSetting70h { get; set; } = new Pages.BlockSetting70h();
        private Pages.BlockSetting71h PageBlockSetting71h { get; set; } = new Pages.BlockSetting71h();
        private Pages.BlockSetting72h PageBlockSetting72h { get; set; } = new Pages.BlockSetting72h();
        private Pages.BlockSetting73h PageBlockSetting73h { get; set; } = new Pages.BlockSetting73h();
        private Pages.BlockSetting74h PageBlockSetting74h { get; set; } = new Pages.BlockSetting74h();
        private Pages.BlockSetting75h PageBlockSetting75h { get; set; } = new Pages.BlockSetting75h();
        private Pages.BlockSetting76h PageBlockSetting76h { get; set; } = new Pages.BlockSetting76h();
        private Pages.BlockSettingEmpty PageBlockSettingEmpty { get; set; } = new Pages.BlockSettingEmpty();
        private Pages.BlockSettingNotselected PageBlockSettingNotSelected { get; set; } = new Pages.BlockSettingNotselected();
        private Pages.BlockSettingUnsupported PageBlockSettingUnSupported { get; set; } = new Pages.BlockSettingUnsupported();

        /// <summary>
        /// Maps each related-parameter category to the parameter keys listed while
        /// IsShowRelatedParamsChecked is true. A key is compared with (Config.Assort &lt;&lt; 8) +
        /// Config.No, so 0x3C05 matches a parameter with Assort 0x3C and No 5; array order is
        /// display order. None maps to an empty array, which leaves ParameterItems empty.
        /// </summary>
        private Dictionary<BlockItem.RelatedParameterTypes, int[]> relatedParameter = new Dictionary<BlockItem.RelatedParameterTypes, int[]>()
        {
            {
                BlockItem.RelatedParameterTypes.Speed,
                new int[]
                {
                    0x3C00, 0x3C01, 0x3C02, 0x3C03, 0x3C04, 0x3C05, 0x3C06, 0x3C07, 0x3C08, 0x3C09,
                    0x3C0A  , 0x3C0B, 0x3C0C, 0x3C0D , 0x3C0E, 0x3C0F, 0x3C40
                }
            },
            {
                BlockItem.RelatedParameterTypes.Time,
                new int[]
                {
                    0x3C10, 0x3C11, 0x3C12, 0x3C13, 0x3C14, 0x3C15, 0x3C16, 0x3C17,
                    0x3C18, 0x3C19, 0x3C1A, 0x3C1B, 0x3C1C, 0x3C1D, 0x3C1E, 0x3C1F,
                    0x3C20, 0x3C21, 0x3C22, 0x3C23, 0x3C24, 0x3C25, 0x3C26, 0x3C27,
                    0x3C28, 0x3C29, 0x3C2A, 0x3C2B, 0x3C2C, 0x3C2D, 0x3C2E, 0x3C2F,
                    0x3C32, 0x3C33, 0x3C3A, 0x3C3B
                }
            },
            {
                BlockItem.RelatedParameterTypes.SpeedTime,
                new int[]
                {
                    0x3C00, 0x3C01, 0x3C02, 0x3C03, 0x3C04, 0x3C05, 0x3C06, 0x3C07, 0x3C08, 0x3C09,
                    0x3C0A  , 0x3C0B, 0x3C0C, 0x3C0D , 0x3C0E, 0x3C0F, 0x3C10, 0x3C11, 0x3C12, 0x3C13,
                    0x3C14, 0x3C15, 0x3C16, 0x3C17, 0x3C18, 0x3C19, 0x3C1A, 0x3C1B, 0x3C1C, 0x3C1D,
                    0x3C1E, 0x3C1F, 0x3C20, 0x3C21, 0x3C22, 0x3C23, 0x3C24, 0x3C25, 0x3C26, 0x3C27,
                    0x3C28, 0x3C29, 0x3C2A, 0x3C2B, 0x3C2C, 0x3C2D, 0x3C2E, 0x3C2F, 0x3C30, 0x3C31,
                    0x3C32, 0x3C33, 0x3C37, 0x3C38, 0x3C39, 0x3C40
                }
            },
            {
                BlockItem.RelatedParameterTypes.Jog,
                new int[]
                {
                    0x3C00, 0x3C01, 0x3C02, 0x3C03, 0x3C04, 0x3C05, 0x3C06, 0x3C07, 0x3C08, 0x3C09,
                    0x3C0A, 0x3C0B, 0x3C0C, 0x3C0D , 0x3C0E, 0x3C0F, 0x3C10, 0x3C11, 0x3C12, 0x3C13,
                    0x3C14, 0x3C15, 0x3C16, 0x3C17, 0x3C18, 0x3C19, 0x3C1A, 0x3C1B, 0x3C1C, 0x3C1D,
                    0x3C1E, 0x3C1F, 0x3C20, 0x3C21, 0x3C22, 0x3C23, 0x3C24, 0x3C25, 0x3C26, 0x3C27,
                    0x3C28, 0x3C29, 0x3C2A, 0x3C2B, 0x3C2C, 0x3C2D, 0x3C2E, 0x3C2F, 0x3C30, 0x3C31,
                    0x3C32, 0x3C33, 0x3C38, 0x3C39, 0x3C40
                }
            },
            {
                BlockItem.RelatedParameterTypes.Homing,
                new int[] { 0x3C30, 0x3C31, 0x3C32, 0x3C33, 0x3C34, 0x3C35, 0x3C36, 0x3C37 }
            },
            {
                BlockItem.RelatedParameterTypes.Unit,
                new int[] { 0x3C3C, 0x3C3D, 0x3C3E, 0x3C3F }
            },
            {
                BlockItem.RelatedParameterTypes.None,
                new int[] { }
            },
        };

        private BlockItem selectedBlockItem;
        private IList<BlockItem> selectedBlockItems;
        /// <summary>
        /// Assigned from outside without change notification. Delete, insert, copy and the
        /// continuity check read it when they run and need at least one item, because LINQ Min and
        /// Max throw on an empty sequence.
        /// </summary>
        public IList<BlockItem> SelectedBlockItems { get => selectedBlockItems; set { selectedBlockItems = value; } }
        public BlockItem SelectedBlockItem 
        { 
            get => selectedBlockItem;
            set
            {
                selectedBlockItem = value;
                OnPropertyChanged(() => SelectedBlockItem);
                OnPropertyChanged(() => IsReferrerBlockExist);
                // The parameter list and settings page are rebuilt before the navigation history
                // and button states; a null selection shows the not-selected page.
                SelectedBlockItemChangedCommandExec();
                if (value != null)
                {
                    // A null selection is not recorded in the navigation history.
                    NavigationManager.Instance.SetNo(value.No);
                }
                UpdateButtonEnabled();
            }
        }
        public bool IsShowRelatedParameterNothingMessage 
        { 
            get
            {
                // True when no parameter row exists, for example when the selected type maps to
                // RelatedParameterTypes.None or none of its keys match; CreateParameterItems
                // raises the notification.
                if (ParameterItems.Count == 0) { return true; }
                return false;
            }
        }
        public bool IsReferrerBlockExist
        {
            get
            {
                // Each read builds the whole ReferrerBlockList, scanning all blocks.
                if (ReferrerBlockList.Count == 0) { return false; }
                return true;
            }
        }
        public bool IsEnabledPaste
        {
            get
            {
                // Scans every block without stopping at the first hit; true when any block still
                // carries the IsCopy mark set by the copy command.
                bool isCopyed = false;
                foreach (var item in BlockItems) 
                {
                    if (item.IsCopy)
                    {
                        isCopyed = true;
                    }
                }
                return isCopyed;
            }
        }
        public bool IsShowRelatedParamsChecked
        {
            get => isShowRelatedParamsChecked;
            set
            {
                isShowRelatedParamsChecked = value;
                // Rebuilding switches between listing all parameters and the related subset; no
                // PropertyChanged is raised for this property itself.
                CreateParameterItems();
            }
        }
        public string SelectedBlockItemName
        {
            get
            {
                // Without a selection the name falls back to the not-selected resource text.
                if (SelectedBlockItem == null)
                {
                    return Resources.BlockItemNameNotselected;
                }
                return SelectedBlockItem.TypeString;
            }
        }
        /// <summary>
        /// Hidden when the manager's caller flag is set, the same flag that suppresses help and
        /// switches the open-file filter.
        /// </summary>
        public bool IsVisibleCommentBtn => !BlockEditorManager.Instance.IsCallPanaterm7;
        public ObservableCollection<BlockItem> ReferrerBlockList
        {
            get
            {
                // A new collection is built on every read, so callers get a snapshot that does not
                // follow later edits; with no selection it stays empty.
                ObservableCollection<BlockItem> refList = new ObservableCollection<BlockItem>();
                if (SelectedBlockItem == null)
                {
                    return refList;
                }
                foreach (var item in BlockItems)
                {
                    switch (item.Type)
                    {
                        case BlockItem.BlockFunctionTypes.Block09h:
                        case BlockItem.BlockFunctionTypes.Block0Ah:
                            // 09h and 0Ah blocks refer to the selected block when Arg2_4 holds its
                            // number.
                            if (item.Block.Arg2_4 == selectedBlockItem.No)
                            {
                                refList.Add(item);
                            }
                            break;
                        case BlockItem.BlockFunctionTypes.Block70h:  //Area AreaCW AreaCCW Set
                            // 70h blocks refer either through Arg7_Byte2 or through a range
                            // starting at Arg6 spanning Arg1 blocks: Arg6 = 10 and Arg1 = 3 cover
                            // 10 to 12, while Arg1 = 0 gives the empty range 10 to 9.
                            if ((item.Block.Arg7_Byte2 == selectedBlockItem.No)
                                || ((item.Block.Arg6 <= selectedBlockItem.No) && ((selectedBlockItem.No) <= (item.Block.Arg6 + item.Block.Arg1 - 1))))
                            {
                                refList.Add(item);
                            }
                            break;
                        case BlockItem.BlockFunctionTypes.Block71h:  //Timer Start
                            // 71h uses the same range test but names a single block in Arg2_4
                            // instead of Arg7_Byte2.
                            if ((item.Block.Arg2_4 == selectedBlockItem.No)
                                || ((item.Block.Arg6 <= selectedBlockItem.No) && ((selectedBlockItem.No) <= (item.Block.Arg6 + item.Block.Arg1 - 1))))
                            {
                                refList.Add(item);
                            }
                            break;
                        case BlockItem.BlockFunctionTypes.Block72h:  //Watch Start
                        case BlockItem.BlockFunctionTypes.Block75h:  //Motion Trigger
                        case BlockItem.BlockFunctionTypes.Block76h:  //Servo Trigger
                            // 72h, 75h and 76h refer only through the Arg6/Arg1 range; block types
                            // not listed in this switch never appear as referrers.
                            if ((item.Block.Arg6 <= selectedBlockItem.No) && ((selectedBlockItem.No) <= (item.Block.Arg6 + item.Block.Arg1 - 1)))
                            {
                                refList.Add(item);
                            }
                            break;
                    }
                }
                return refList;
            }
        }

        /// <summary>
        /// Position of the block last highlighted by monitoring; it starts at 0, so the first
        /// update resets block 0's colors whether or not it was highlighted.
        /// </summary>
        private int lastMonitorBlockNumber = 0;
        private bool onMonitoring;

        public bool OnMonitoring
        {
            get => onMonitoring;
            set
            {
                // Only a real change does anything, so assigning the current value neither starts
                // nor stops MonitorManager.
                if (onMonitoring != value)
                {
                    if (value)
                    {
                        // An unsynced amplifier RAM prompts before starting. On Yes,
                        // WriteCommandExec runs up to its first await, so the RAM write itself
                        // finishes before Start while its splash closes later. Monitoring starts
                        // whatever the answer.
                        if (BlockEditorManager.Instance.AmpRAMSync == BlockEditorManager.SyncState.NotSync)
                        {
                            MessageBoxResult ret = this.ShowMessageDialog(Resources.AmpRAMNotSyncMsg, MessageTypes.Warning);
                            if (ret == MessageBoxResult.Yes)
                            {
                                WriteCommandExec();
                            }
                        }

                        MonitorManager.Instance.Start();
                    }
                    else
                    {
                        MonitorManager.Instance.Stop();
                    }

                    // The field is set after Start or Stop, so the command predicates below
                    // already see the new value when their CanExecuteChanged is raised.
                    onMonitoring = value;
                    OnPropertyChanged(() => OnMonitoring);

                    // Refreshes each command whose predicate checks monitoring; a command that
                    // starts depending on OnMonitoring must be added here.
                    BlockItemDeleteCommand.RaiseCanExecuteChanged();
                    BlockItemInsertCommand.RaiseCanExecuteChanged();
                    BlockItemCopyCommand.RaiseCanExecuteChanged();
                    BlockItemPasteCommand.RaiseCanExecuteChanged();
                    UndoCommand.RaiseCanExecuteChanged();
                    RedoCommand.RaiseCanExecuteChanged();
                    NextCommand.RaiseCanExecuteChanged();
                    PrevCommand.RaiseCanExecuteChanged();
                    OpenCommand.RaiseCanExecuteChanged();
                    SaveCommand.RaiseCanExecuteChanged();
                    CommentCommand.RaiseCanExecuteChanged();
                    ReadCommand.RaiseCanExecuteChanged();
                    WriteCommand.RaiseCanExecuteChanged();
                    WriteEEPCommand.RaiseCanExecuteChanged();
                }
            }
        }

        /// <summary>
        /// Defaults to true, so a new window lists only the parameters related to the selected
        /// block.
        /// </summary>
        private bool isShowRelatedParamsChecked = true;
        /// <summary>
        /// Copies made by the copy command, sorted by ascending No; insert reverses it in place,
        /// and CopyClear empties it after insert, paste or cancel.
        /// </summary>
        private List<BlockItem> clipboardBlockItems = new List<BlockItem>();
        /// <summary>
        /// Start block decoded from the block-select pins during monitoring, or --- when not all
        /// eight pins are configured.
        /// </summary>
        private string onMonitoringStartBlock = string.Empty;
        public string OnMonitoringStartBlock
        {
            get => onMonitoringStartBlock;
            set
            {
                onMonitoringStartBlock = value;
                OnPropertyChanged(() => OnMonitoringStartBlock);
            }
        }

        /// <summary>
        /// Name of the block currently running, taken from BlockItemsSelections; set to empty when
        /// monitoring data stops.
        /// </summary>
        private string onMonitoringBlock = string.Empty;
        public string OnMonitoringBlock
        {
            get => onMonitoringBlock;
            set
            {
                onMonitoringBlock = value;
                OnPropertyChanged(() => OnMonitoringBlock);
            }
        }

        /// <summary>
        /// Changed only by NotifyAmpState; IsOnline and the read and write predicates derive from
        /// it.
        /// </summary>
        private BlockEditorManager.ConnectionState connectionState;
        /// <summary>
        /// Connect and ReConnect count as online; every other state counts as offline.
        /// </summary>
        public bool IsOnline => connectionState == BlockEditorManager.ConnectionState.Connect ||
                                connectionState == BlockEditorManager.ConnectionState.ReConnect;

        public void SelectedBlockItemChangedCommandExec()
        {
            // The parameter list is rebuilt first, so it follows the new selection even when the
            // page object stays the same.
            CreateParameterItems();

            if (SelectedBlockItem == null)
            {
                // With no selection the not-selected page is shown and no guide event is raised.
                CurrentPageVm = PageBlockSettingNotSelected;
                OnPropertyChanged(() => CurrentPageVm);
                OnPropertyChanged(() => SelectedBlockItemName);
            }
            else
            {
                // Each block type has its own page, except that 0Ah through 0Dh share the 0Ah
                // page. A type missing here leaves CurrentPageVm unchanged while the guide below
                // still updates.
                switch (SelectedBlockItem.Type)
                {
                    case BlockItem.BlockFunctionTypes.Block01h:
                        CurrentPageVm = PageBlockSetting01h;
                        PageBlockSetting01h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block02h:
                        CurrentPageVm = PageBlockSetting02h;
                        PageBlockSetting02h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block03h:
                        CurrentPageVm = PageBlockSetting03h;
                        PageBlockSetting03h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block04h:
                        CurrentPageVm = PageBlockSetting04h;
                        PageBlockSetting04h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block05h:
                        CurrentPageVm = PageBlockSetting05h;
                        PageBlockSetting05h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block06h:
                        CurrentPageVm = PageBlockSetting06h;
                        PageBlockSetting06h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block07h:
                        CurrentPageVm = PageBlockSetting07h;
                        PageBlockSetting07h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block08h:
                        CurrentPageVm = PageBlockSetting08h;
                        PageBlockSetting08h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block09h:
                        CurrentPageVm = PageBlockSetting09h;
                        PageBlockSetting09h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block0Ah:
                    case BlockItem.BlockFunctionTypes.Block0Bh:
                    case BlockItem.BlockFunctionTypes.Block0Ch:
                    case BlockItem.BlockFunctionTypes.Block0Dh:
                        CurrentPageVm = PageBlockSetting0Ah;
                        PageBlockSetting0Ah.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block60h:
                        CurrentPageVm = PageBlockSetting60h;
                        PageBlockSetting60h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block61h:
                        CurrentPageVm = PageBlockSetting61h;
                        PageBlockSetting61h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block62h:
                        CurrentPageVm = PageBlockSetting62h;
                        PageBlockSetting62h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block70h:
                        CurrentPageVm = PageBlockSetting70h;
                        PageBlockSetting70h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block71h:
                        CurrentPageVm = PageBlockSetting71h;
                        PageBlockSetting71h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block72h:
                        CurrentPageVm = PageBlockSetting72h;
                        PageBlockSetting72h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block73h:
                        CurrentPageVm = PageBlockSetting73h;
                        PageBlockSetting73h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block74h:
                        CurrentPageVm = PageBlockSetting74h;
                        PageBlockSetting74h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block75h:
                        CurrentPageVm = PageBlockSetting75h;
                        PageBlockSetting75h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Block76h:
                        CurrentPageVm = PageBlockSetting76h;
                        PageBlockSetting76h.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.Empty:
                        CurrentPageVm = PageBlockSettingEmpty;
                        PageBlockSettingEmpty.UpdateBlockItem(SelectedBlockItem);
                        break;
                    case BlockItem.BlockFunctionTypes.BlockUnsupported:
                        CurrentPageVm = PageBlockSettingUnSupported;
                        PageBlockSettingUnSupported.UpdateBlockItem(selectedBlockItem);
                        break;
                }

                // Guide files sit under the roaming application-data folder, in a vendor and
                // product subfolder.
                string vendor = "Lorvolin Industry";
                string productName = "PANATERM";
                string userFolder = Path.Combine(
                    Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                    vendor,
                    productName);
                // The type's numeric value as two lowercase hex digits plus h.rtf; a value of 10
                // gives 0ah.rtf.
                string rtfName = ((int)SelectedBlockItem.Type).ToString("x2") + "h.rtf";
                // Only the first two letters of the current culture name choose the language
                // folder, so ja-JP and ja both read from ja.
                string path = Path.Combine(userFolder, "Guide", CultureInfo.CurrentCulture.Name.Substring(0, 2), rtfName);
                // When the file does not exist, the guide event receives null instead of a path.
                if (!File.Exists(path)) path = null;
                ShowGuideEvent?.Invoke(this, path);

                OnPropertyChanged(() => CurrentPageVm);
                OnPropertyChanged(() => SelectedBlockItemName);
            }
        }

        public void UpdateBlocks()
        {
            // The shared BlockItemsSelections list is refreshed before the page and items are
            // notified. CurrentPageVm must already be set, which the first selection does.
            BlockItemsSelections.Instance.UpdateBlocks();
            CurrentPageVm.ParameterChanged();
            foreach (var item in BlockItems)
            {
                item.ParameterChanged();
            }
        }

        /// <summary>
        /// Re-raises property notifications for each parameter row without rebuilding the list.
        /// </summary>
        public void UpdateParameters()
        {
            foreach (var item in ParameterItems)
            {
                item.RaiseOnPropertyChanged();
            }
        }

        /// <summary>
        /// Refreshes the read/write, undo/redo and navigation buttons; delete, insert, copy and
        /// paste are refreshed only from the OnMonitoring setter.
        /// </summary>
        public void UpdateButtonEnabled()
        {
            ReadCommand.RaiseCanExecuteChanged();
            WriteCommand.RaiseCanExecuteChanged();
            WriteEEPCommand.RaiseCanExecuteChanged();
            UndoCommand.RaiseCanExecuteChanged();
            RedoCommand.RaiseCanExecuteChanged();
            NextCommand.RaiseCanExecuteChanged();
            PrevCommand.RaiseCanExecuteChanged();
        }

        public void ShowDialogWindow(IDialogVm dwVm)
        {
            // Nothing happens when no handler is attached.
            ShowDialogWindowEvent?.Invoke(this, dwVm);
        }

        public MessageBoxResult ShowMessageDialog(string message, MessageTypes type = MessageTypes.Error)
        {
            ShowMessageArgs messageArgs = new ShowMessageArgs 
            {
                Message = message, 
                Type = type
            };

            // With no handler attached, the initial Result of the new ShowMessageArgs is returned.
            ShowMessageDialogEvent?.Invoke(this, messageArgs);
            return messageArgs.Result;
        }

        public void OnClose(object sender, EventArgs e)
        {
            // Going through the setter makes MonitorManager.Stop run; unsubscribing afterwards
            // keeps the singleton from calling into, and holding a reference to, this closed
            // window.
            OnMonitoring = false;
            MonitorManager.Instance.Update -= MonitorUpdateEvent;
        }

        public void OnClosing(object sender, CancelEventArgs e)
        {
			// Online closing offers to store data in the amplifier; offline closing offers to save
			// a file. Setting e.Cancel keeps the window open.
			if (IsOnline)
            {
                // No prompt appears when RAM and EEPROM are both in sync.
                if (BlockEditorManager.Instance.AmpRAMSync != BlockEditorManager.SyncState.SyncRAM_SyncEEP)
                {
                    var result = this.ShowMessageDialog(Resources.MsgCheckWriteEEP, MessageTypes.Ynq);
                    switch (result)
                    {
                        case MessageBoxResult.Yes:
                            //ウィンドウを閉じるときの演出
                            this.ShowSplashDialog(Resources.MsgWriteAmp);

                            //AMPが非同期なら、RAMに書き込む
                            if (BlockEditorManager.Instance.AmpRAMSync == BlockEditorManager.SyncState.NotSync)
                            {
                                // RAM is written first only when it is out of sync; a failure
                                // cancels closing, and the break leaves the switch without
                                // attempting the EEPROM write.
                                bool ret = BlockEditorManager.Instance.WriteParams(Params.WriteTypes.RAM);
                                if (!ret)
                                {
                                    this.CloseSplashDialog();
                                    this.ShowMessageDialog(Resources.MsgWriteDisconnection, MessageTypes.Error);
                                    e.Cancel = true;
                                    break;
                                }
                            }

                            //AMPにEEPROMに書き込む
                            bool ret1 = BlockEditorManager.Instance.WriteParams(Params.WriteTypes.EEPROM);
                            // A failed EEPROM write keeps the window open; the splash is closed in
                            // both outcomes.
                            if (!ret1)
                            {
                                this.CloseSplashDialog();
                                this.ShowMessageDialog(Resources.MsgWriteDisconnection, MessageTypes.Error);
                                e.Cancel = true;
                            }
                            else this.CloseSplashDialog();
                            break;

                        // No closes without writing; Cancel, or any other result, keeps the window
                        // open.
                        case MessageBoxResult.No:
                            break;

                        case MessageBoxResult.Cancel:
                        default:
                            e.Cancel = true;
                            break;
                    }
                }
            }
            else
            {
                // Offline, a prompt appears only when the manager reports unsaved edits.
                if (BlockEditorManager.Instance.IsEdited)
                {
                    // This flag selects a Yes/No/Cancel prompt whose save runs synchronously, so a
                    // cancelled save dialog also cancels closing.
                    if (BlockEditorManager.Instance.IsShowFileSaveMessageDialogCancel)
                    {
                        MessageBoxResult ret1 = this.ShowMessageDialog(Resources.MsgCheckSaveChangedFile, MessageTypes.Ynq);
                        switch (ret1)
                        {
                            case MessageBoxResult.Yes:
                                //ファイル保存
                                if (!SaveFileOnClosing()) e.Cancel = true;
                                break;

                            case MessageBoxResult.No:
                                break;

                            case MessageBoxResult.Cancel:
                            default:
                                e.Cancel = true;
                                break;
                        }
                    }
                    else
                    {
                        // This prompt cannot cancel closing. SaveCommandExec is async void; its
                        // save dialog and SaveParams run before its first await, but the window
                        // closes even when the save dialog is dismissed.
                        MessageBoxResult ret = this.ShowMessageDialog(Resources.MsgCheckSaveChangedFile, MessageTypes.Warning);
                        switch (ret)
                        {
                            case MessageBoxResult.Yes:
                                //ファイル保存
                                SaveCommandExec();
                                break;

                            case MessageBoxResult.No:
                                break;
                        }
                    }
                }
            }
        }

        public void CreateBlockItems()
        {
            // Every wrapper is recreated, so earlier copy marks and monitoring highlights are
            // dropped along with the old items.
            BlockItems.Clear();

            List<Block> blocks = BlockEditorManager.Instance.Params.Blocks;
            foreach (Block blk in blocks)
            {
                BlockItems.Add(new BlockItem(blk));
            }

            BlockItemsSelections.Instance.UpdateBlocks();
            // First throws when the manager holds no blocks, so Params.Blocks must be non-empty.
            // Assigning SelectedBlockItem already runs the selection handler, and the next line
            // runs it once more.
            SelectedBlockItem = BlockItems.First();
            SelectedBlockItemChangedCommandExec();
        }

        public void CreateParameterItems()
        {
            // Old rows are unsubscribed before the clear so discarded ParameterItems no longer
            // trigger UpdateBlocks.
            foreach (var item in ParameterItems)
            {
                item.ParamterChanged -= UpdateBlocks;
            }
            ParameterItems.Clear();

            // When unchecked, every parameter is listed in the manager's order.
            if (!IsShowRelatedParamsChecked)
            {
                List<Parameter> parameters = BlockEditorManager.Instance.Params.Parameters;
                foreach (Parameter parameter in parameters)
                {
                    var parameterItem = new ParameterItem(parameter);
                    parameterItem.ParamterChanged += UpdateBlocks;
                    ParameterItems.Add(parameterItem);
                }
            }
            else
            {
                BlockItem.RelatedParameterTypes blockType = BlockItem.RelatedParameterTypes.None;
                if (SelectedBlockItem == null)
                {
                    blockType = BlockItem.RelatedParameterTypes.None;
                }
                else
                {
                    // 01h and 02h use SpeedTime, 03h Jog, 04h Homing, 06h Speed, 60h Time, and
                    // 70h, 71h, 72h, 75h and 76h use Unit; every other type, like no selection,
                    // lists nothing.
                    switch (SelectedBlockItem.Type)
                    {
                        case BlockItem.BlockFunctionTypes.Block01h:
                        case BlockItem.BlockFunctionTypes.Block02h:
                            blockType = BlockItem.RelatedParameterTypes.SpeedTime;
                            break;
                        case BlockItem.BlockFunctionTypes.Block03h:
                            blockType = BlockItem.RelatedParameterTypes.Jog;
                            break;
                        case BlockItem.BlockFunctionTypes.Block04h:
                            blockType = BlockItem.RelatedParameterTypes.Homing;
                            break;
                        case BlockItem.BlockFunctionTypes.Block06h:
                            blockType = BlockItem.RelatedParameterTypes.Speed;
                            break;
                        case BlockItem.BlockFunctionTypes.Block60h:
                            blockType = BlockItem.RelatedParameterTypes.Time;
                            break;
                        case BlockItem.BlockFunctionTypes.Block70h:
                        case BlockItem.BlockFunctionTypes.Block71h:
                        case BlockItem.BlockFunctionTypes.Block72h:
                        case BlockItem.BlockFunctionTypes.Block75h:
                        case BlockItem.BlockFunctionTypes.Block76h:
                            blockType = BlockItem.RelatedParameterTypes.Unit;
                            break;
                        default:
                            blockType = BlockItem.RelatedParameterTypes.None;
                            break;
                    }
                }

                // Every category this method can choose has an entry in the dictionary, so the
                // indexer finds a value.
                int[] relatedParam = relatedParameter[blockType];
                for (int i = 0; i < relatedParam.Length; i++)
                {
                    int key = relatedParam[i];
                    // Keys without a matching parameter are skipped, so the list can be shorter
                    // than the key array; key 0x3C10 matches Assort 0x3C with No 0x10.
                    Parameter parameter = BlockEditorManager.Instance.Params.Parameters.FirstOrDefault(x => (x.Config.Assort << 8) + x.Config.No == key);
                    if (parameter != null)
                    {
                        var parameterItem = new ParameterItem(parameter);
                        parameterItem.ParamterChanged += UpdateBlocks;
                        ParameterItems.Add(parameterItem);
                    }
                }
            }
            // Raised after either branch so the empty-list message follows the new contents.
            OnPropertyChanged(() => IsShowRelatedParameterNothingMessage);
        }

        /// <summary>
        /// Rebuilt from the manager's pin configuration; each pin's Symbol becomes Name and its
        /// Name becomes Description.
        /// </summary>
        public void CreatePinItems()
        {
            PinItems.Clear();

            foreach (var pin in BlockEditorManager.Instance.PinsConfigs)
            {
                PinItem item = new PinItem
                {
                    Name = pin.Symbol,
                    Description = pin.Name
                };
                PinItems.Add(item);
            }
        }

        public bool OpenFile()
        {
            OpenFileDialog dialog = CreateOpenFileDialog();
            if (dialog.ShowDialog() != true) return false;

            // OpenParams returns 0 on success and 1 on a read failure; only 1 is reported, and any
            // other code just returns false.
            int ret = BlockEditorManager.Instance.OpenParams(dialog.FileName);
            switch (ret)
            {
                case 0:
                    // Blocks, parameters and pins are rebuilt from the loaded data; undo and
                    // navigation history are not reset here, unlike in OpenCommandExec.
                    CreateBlockItems();
                    CreateParameterItems();
                    CreatePinItems();
                    return true;
                case 1:
                    this.ShowMessageDialog(Resources.MsgErrorFailedReadFile);
                    return false;
            }
            return false;
        }

        public bool OpenFile(string filename)
        {
            // Unlike the dialog version, a non-zero result is not reported to the user.
            int ret = BlockEditorManager.Instance.OpenParams(filename);
            if (ret == 0)
            {
                CreateBlockItems();
                CreateParameterItems();
                CreatePinItems();
                return true;
            }
            else return false;
        }

        public void OpenDropFile(string filename)
        {
            // The splash closes whether or not the file loaded, since the result of OpenFile is
            // not checked.
            ShowSplashDialog(Resources.MsgReadFile);

            OpenFile(filename);

            CloseSplashDialog();
        }

        public bool ReadAmp()
        {
            // Failures are reported here, so callers such as ReadCommandExec show no message of
            // their own.
            bool ret = BlockEditorManager.Instance.ReadParams();
            if (!ret)
            {
                this.ShowMessageDialog(Resources.MsgErrorFailedReadAmp);
                return false;
            }
            else
            {
                CreateBlockItems();
                CreateParameterItems();
                CreatePinItems();

                return true;
            }
        }

        public void SelectBlockItem(int no)
        {
            // no is a position in BlockItems; a value outside 0 to Count − 1 throws
            // ArgumentOutOfRangeException. The full selection handler runs before the view anchors
            // and scrolls to the item.
            SelectedBlockItem = BlockItems[no];
            SetBlockListBoxAnchorItemEvent?.Invoke(this, SelectedBlockItem);
            SetBlockListBoxScrollPositionEvent?.Invoke(this, SelectedBlockItem);
        }

        /// <summary>
        /// 接続状態の変更があった時に呼び出される
        /// </summary>
        /// <param name="state"></param>
        internal void NotifyAmpState(BlockEditorManager.ConnectionState state)
        {
            // A disconnect forces monitoring off through the setter, which stops MonitorManager
            // and re-enables the editing commands.
            connectionState = state;
            if (connectionState == BlockEditorManager.ConnectionState.DisConnect)
            {
                OnMonitoring = false;
            }
            OnPropertyChanged(() => IsOnline);
            ReadCommand.RaiseCanExecuteChanged();
            WriteCommand.RaiseCanExecuteChanged();
            WriteEEPCommand.RaiseCanExecuteChanged();
        }

        private void BlockItemDoubleClickCommandExec()
        {
            
        }

        private void BlockItemDeleteCommandExec()
        {
            // The undo snapshot is taken before anything moves.
            UndoManager.Instance.Do(SelectedBlockItem);

            // A separate list is sorted, leaving the order of SelectedBlockItems alone.
            List<BlockItem> selectedBlockItems = new List<BlockItem>();
            foreach (var item in SelectedBlockItems)
            {
                selectedBlockItems.Add(item);
            }

            //配列の降順で削除
            selectedBlockItems.Sort((a, b) => b.No - a.No);

            // Deleting the highest number first keeps the lower selected numbers valid: deleting 2
            // before 5 would shift block 5 to position 4.
            foreach (var item in selectedBlockItems)
            {
                int index = item.No;
                // The list keeps its length: each deletion copies later blocks up by one and turns
                // the last block Empty. With BlockCount 5, deleting 1 copies 2→1, 3→2, 4→3 and
                // clears 4.
                int lastBlockIndex = BlockEditorManager.Instance.BlockCount - 1;

                foreach (var blockitem in BlockItems)      //Block指定のBlockを更新
                {
                    blockitem.IndexChanged(index, -1);
                }

                for (int i = index; i < lastBlockIndex; i++)
                {
                    BlockItems[i + 1].CopyTo(BlockItems[i]);
                }
                BlockItems[lastBlockIndex].ClearAs(BlockItem.BlockFunctionTypes.Empty);
            }

            // Any pending copy is discarded after the edit.
            CopyClear();

            UpdateBlocks();
            SelectedBlockItemChangedCommandExec();
        }

        private void BlockItemDeleteEmptyCommandExcec()
        {
            // Unlike delete, blocks are cleared in place without shifting, so the numbers of other
            // blocks and references to them stay as they were.
            UndoManager.Instance.Do(SelectedBlockItem);

            foreach (var item in SelectedBlockItems)
            {
                item.ClearAs(BlockItem.BlockFunctionTypes.Empty);
            }

            CopyClear();

            UpdateBlocks();
            SelectedBlockItemChangedCommandExec();
        }

        /// <summary>
        /// Shared by delete and delete-empty: requires a selection and no running monitor.
        /// </summary>
        private bool CanBlockItemDeleteCommandExec()
        {
            if (SelectedBlockItem == null) { return false; }
            return onMonitoring == false;
        }

        private void BlockItemInsertCommandExec()
        {
            // Insertion happens at the lowest selected number.
            int index = SelectedBlockItems.Min(x => x.No);
            // An empty clipboard inserts one Empty block; otherwise the copied blocks are
            // inserted.
            if (clipboardBlockItems.Count == 0)
            {
                // The last block is pushed out of the list, so a non-empty last block triggers a
                // warning, and No abandons the insert along with any pending copy.
                if (BlockItems[BlockEditorManager.Instance.BlockCount - 1].Type != BlockItem.BlockFunctionTypes.Empty)
                {
                    MessageBoxResult ret = MessageBoxResult.None;
                    ret = this.ShowMessageDialog(Resources.MsgBlockLastInsert, MessageTypes.Warning);
                    if (ret == MessageBoxResult.No)
                    {
                        CopyClear();
                        return;
                    }
                }

                UndoManager.Instance.Do(SelectedBlockItem);

                // Copying runs from BlockCount − 2 downward so each block is copied before being
                // overwritten. With BlockCount 5 and index 1: 3→4, 2→3, 1→2, then block 1 becomes
                // Empty and the old block 4 is lost.
                int lastBlockIndex = BlockEditorManager.Instance.BlockCount - 2;
                foreach (var item in BlockItems)    //Block指定のBlockを更新
                {
                    item.IndexChanged(index, 1);
                }

                for (int i = lastBlockIndex; i >= index; i--)
                {
                    BlockItems[i].CopyTo(BlockItems[i + 1]);
                }

                BlockItems[index].ClearAs(BlockItem.BlockFunctionTypes.Empty);

                UpdateBlocks();
                SelectedBlockItemChangedCommandExec();
            }
            else
            {
                for (int i = 0; i < clipboardBlockItems.Count; i++)
                {
                    // Checks the last Count blocks, which the insert pushes out; the first
                    // non-empty one prompts once, and Yes leaves the loop without checking
                    // further.
                    if (BlockItems[BlockEditorManager.Instance.BlockCount - (i + 1)].Type != BlockItem.BlockFunctionTypes.Empty)
                    {
                        MessageBoxResult ret = MessageBoxResult.None;
                        ret = this.ShowMessageDialog(Resources.MsgBlockLastInsert, MessageTypes.Warning);
                        if (ret == MessageBoxResult.No)
                        {
                            CopyClear();
                            return;
                        }
                        break;
                    }
                }

                UndoManager.Instance.Do(SelectedBlockItem);

                // Reversed because every item goes in at the same index and pushes earlier ones
                // down: [5, 6, 7] becomes [7, 6, 5], and after three inserts at index 2 the blocks
                // at 2, 3 and 4 hold 5, 6 and 7.
                clipboardBlockItems.Reverse();
                for (int i = 0; i < clipboardBlockItems.Count; i++)
                {
                    // Each pass repeats the single-block shift by one position, then copies the
                    // next clipboard item into index.
                    int lastBlockIndex = BlockEditorManager.Instance.BlockCount - 2;
                    foreach (var item in BlockItems)    //Block指定のBlockを更新
                    {
                        item.IndexChanged(index, 1);
                    }

                    for (int j = lastBlockIndex; j >= index; j--)
                    {
                        BlockItems[j].CopyTo(BlockItems[j + 1]);
                    }

                    clipboardBlockItems[i].CopyTo(BlockItems[index]);
                }

                // Clearing here also drops the clipboard, whose order was reversed above.
                CopyClear();

                UpdateBlocks();
                SelectedBlockItemChangedCommandExec();
            }
        }

        private bool CanBlockItemInsertCommandExec()
        {
            if(SelectedBlockItem == null) { return false; }
            return onMonitoring == false;
        }

        /// <summary>
        /// Clears every copy mark, restores the plain insert label on every item's context menu,
        /// and empties the clipboard.
        /// </summary>
        private void CopyClear()
        {
            var IsCopyBlockItems = BlockItems.Where(elm => elm.IsCopy);
            foreach (var item in IsCopyBlockItems)
            {
                item.IsCopy = false;
            }

            foreach (var item in BlockItems)
            {
                item.RightClickInsert = Resources.Insert;
            }

            clipboardBlockItems.Clear();
        }

        /// <summary>
        /// Called by the 72h and 76h pages after their watch items change; every block re-evaluates
        /// its warning.
        /// </summary>
        private void UpdateWarnings()
        {
            foreach (BlockItem item in BlockItems)
            {
                item.WarningChanged();
            }
        }

        private void BlockItemCopyCommandExec()
        {
            // Only a gap-free run of block numbers can be copied; otherwise an error is shown and
            // the existing clipboard is kept.
            bool result = CheckSelectedBlockItemsContinuity();
            if (!result)
            {
                this.ShowMessageDialog(Resources.MsgErrorCannotCopy);
                return;
            }

            CopyClear();

            //IsCopyをすべてfalseにする
            var IsCopyBlockItems = BlockItems.Where(elm => elm.IsCopy);
            foreach (var item in IsCopyBlockItems)
            {
                item.IsCopy = false;
            }
            // The context-menu label switches to insert-copy, matching the clipboard branch that
            // insert now takes.
            foreach (var item in BlockItems)
            {
                item.RightClickInsert = Resources.InsertCopyBlock;
            }

            //クリップボードをクリア
            clipboardBlockItems.Clear();

            //SelectedBlockItemsのディープコピー
            foreach (var item in SelectedBlockItems)
            {
                // Each copy wraps a new Block, and the source Block.Index is carried over
                // explicitly; the sort below and paste's overlap test compare clipboard items by
                // No.
                BlockItem newItem = new BlockItem(new Block());
                item.CopyTo(newItem);
                newItem.Block.Index = item.Block.Index;

                clipboardBlockItems.Add(newItem);

                // IsCopy marks the source blocks, which IsEnabledPaste checks.
                item.IsCopy = true;
            }

            //若い順にソート
            clipboardBlockItems.Sort((a, b) => a.No - b.No);
        }

        private bool CanBlockItemCopyCommandExec()
        {
            if (SelectedBlockItem == null) { return false; }
            return onMonitoring == false;
        }

        private void BlockItemPasteCommandExec()
        {
            if (IsEnabledPaste)
            {
                // Pasting overwrites consecutive blocks starting at the selected number; nothing
                // is shifted.
                int index = SelectedBlockItem.No;
                //選択項目とペースト範囲が被っていないかチェック
                for (int i = index; i < index + clipboardBlockItems.Count; i++)
                {
                    // Refuses when a target position equals the No of a clipboard item: copies of
                    // 4–6 pasted at 5 would target 5–7, and 5 is a clipboard No.
                    if (clipboardBlockItems.FindIndex(x => x.No == i) != -1)
                    {
                        this.ShowMessageDialog(Resources.MsgErrorCannotPasteOverlap);
                        CopyClear();    //ペースト禁止の場合はクリア
                        return;
                    }
                }

                //選択項目とペースト範囲がBlocksからはみ出ていないかチェック
                if (index + clipboardBlockItems.Count > this.BlockItems.Count)
                {
                    // With 10 blocks and 3 copies, index 7 fills 7–9, while index 8 would need
                    // position 10 and is refused.
                    this.ShowMessageDialog(Resources.MsgErrorCannotPasteOverflow);
                    CopyClear();    //ペースト禁止の場合はクリア
                    return;
                }

                MessageBoxResult ret;
                ret = this.ShowMessageDialog(Resources.MsgBlockPaste, MessageTypes.Warning);
                // Only Yes writes; any other answer leaves the blocks, copy marks and clipboard
                // untouched.
                if(ret == MessageBoxResult.Yes)
                {
                    UndoManager.Instance.Do(SelectedBlockItem);

                    foreach (var item in clipboardBlockItems)
                    {
                        // The post-increment writes the copies to consecutive positions in
                        // ascending order.
                        item.CopyTo(BlockItems[index++]);
                    }

                    CopyClear();

                    UpdateBlocks();
                    SelectedBlockItemChangedCommandExec();
                }
            }
        }

        private bool CanBlockItemPasteCommandExec()
        {
            if (SelectedBlockItem == null) { return false; }
            return onMonitoring == false;
        }

        private void BlockItemCancelCommandExec()
        {
            CopyClear();
        }

        /// <summary>
        /// 選択したブロックが全て連続したブロックかチェックする
        /// </summary>
        /// <returns></returns>
        private bool CheckSelectedBlockItemsContinuity()
        {
            // Distinct numbers are contiguous exactly when max − min is smaller than their count:
            // {3, 4, 5} gives 2 < 3 and passes, {3, 5} gives 2 ≥ 2 and fails.
            int maxIndex = SelectedBlockItems.Max(x => x.No);
            int minIndex = SelectedBlockItems.Min(x => x.No);
            if (maxIndex - minIndex >= SelectedBlockItems.Count)
            {
                return false;
            }
            return true;
        }

        private void MonitorUpdateEvent(object sender, MonitorData data)
        {
            // A non-negative number is the running block; a negative one ends the highlight and
            // clears pin states.
            if (data.BlockNumber >= 0)
            {      //No Data = -1

                //直前モニタのBlockをWhiteにする
                BlockItem lastMonitorBlock = BlockItems[lastMonitorBlockNumber];
                // The previous highlight is reset before the new one is drawn, so when the number
                // is unchanged the same item ends up highlighted.
                lastMonitorBlock.IsCurrent = Visibility.Collapsed;
                lastMonitorBlock.BgColor = "White";
                lastMonitorBlock.Color = "LightGray";
                lastMonitorBlock.FontWeight = "Normal";

                //モニタ結果を現在モニタブロックとして更新
                BlockItem currentMonitorBlock = BlockItems[data.BlockNumber];
                currentMonitorBlock.IsCurrent = Visibility.Visible;
                currentMonitorBlock.BgColor = "#5870D6";
                currentMonitorBlock.Color = "White";
                currentMonitorBlock.FontWeight = "Bold";

                lastMonitorBlockNumber = data.BlockNumber;
                // The block number indexes both BlockItems and the shared
                // BlockItemsSelections.Blocks name list.
                OnMonitoringBlock = BlockItemsSelections.Instance.Blocks[data.BlockNumber];

                // Pin states are matched to PinItems by position.
                var pinState = data.GetPinState();
                for (int i = 0; i < PinItems.Count; i++)
                {
                    PinItems[i].State = pinState[i];
                }

                int blockNo = 0;
                bool hasBlockSignal = false;
                // Reads eight select pins named B-SEL1, B-SEL2, B-SEL4 up to B-SEL128 as the bits
                // of the start block. The loop stops at the first name with no pin, leaving
                // hasBlockSignal false, so a number appears only when all eight exist; with only
                // B-SEL1 and B-SEL4 on, blockNo is 5.
                for (int i = 0; i < 8; i++)
                {
                    hasBlockSignal = false;
                    for (int j = 0; j < PinItems.Count; j++)
                    {
                        if (data.PinsConfigs[j].Name == "B-SEL" + (1 << i).ToString())
                        {
                            if (pinState[j])
                            {
                                blockNo |= 1 << i;
                            }
                            hasBlockSignal = true;
                            break;
                        }
                    }

                    if (!hasBlockSignal) break;
                }

                if (hasBlockSignal)
                {
                    OnMonitoringStartBlock = BlockItemsSelections.Instance.Blocks[blockNo];
                }
                else OnMonitoringStartBlock = "---";
            }
            else
            {
                OnMonitoringBlock = string.Empty;

                //Monitor終了の場合
                BlockItem lastMonitorBlock = BlockItems[lastMonitorBlockNumber];
                // Removes the highlight from the last monitored block; lastMonitorBlockNumber
                // keeps its value.
                lastMonitorBlock.IsCurrent = Visibility.Collapsed;
                lastMonitorBlock.FontWeight = "Nomal";
                lastMonitorBlock.BgColor = "White";
                lastMonitorBlock.Color = "LightGray";
                lastMonitorBlock.FontWeight = "Nomal";

                // Re-notifies OnMonitoring without changing the field, so bindings re-read its
                // value.
                OnPropertyChanged(() => OnMonitoring);

                for (int i = 0; i < PinItems.Count; i++)
                {
                    PinItems[i].State = false;
                }
            }
        }

        private void UndoCommandExec()
        {
            // Only button states are refreshed after undo or redo.
            UndoManager.Instance.Undo();
            this.UpdateButtonEnabled();
        }

        private bool CanUndoCommandExec()
        {
            // Disabled during monitoring or when UndoManager has nothing to undo.
            return !OnMonitoring && UndoManager.Instance.IsEnabledUndo();
        }

        private void RedoCommandExec()
        {
            UndoManager.Instance.Redo();
            this.UpdateButtonEnabled();
        }

        private bool CanRedoCommandExec()
        {
            return !OnMonitoring && UndoManager.Instance.IsEnabledRedo();
        }

        private void PrevCommandExec()
        {
            // Prev and Next return a block number from the navigation history, used as an index;
            // selecting it passes the number to SetNo again through the SelectedBlockItem setter.
            int no = NavigationManager.Instance.Prev();
            SelectBlockItem(no);
        }
        private bool CanPrevCommandExec()
        {
            // Navigation stays enabled during monitoring, unlike the editing commands.
            return NavigationManager.Instance.IsEnabledPrev();
        }

        private void NextCommandExec()
        {
            int no = NavigationManager.Instance.Next();
            SelectBlockItem(no);
        }
        private bool CanNextCommandExec()
        {
            return NavigationManager.Instance.IsEnabledNext();
        }

        private void ShowReferrerBlockCommandExec()
        {
            // Hands the view a freshly built referrer list.
            SetReferrerBlockItemsSourceEvent?.Invoke(this, ReferrerBlockList);
        }

        private void ShowHelpCommandExec()
        {
            if (BlockEditorManager.Instance.IsCallPanaterm7)
            {
                // 呼び出し元がPANATERM7の場合、ヘルプを出さない
            }
            else
            {
                // A relative path resolved against the process's current directory, with the same
                // two-letter language folder as the guides.
                string path = Path.Combine("help", CultureInfo.CurrentCulture.Name.Substring(0, 2), "BlockEditor2.pdf");
                FileHelper.OpenPdf(path);
            }
        }

        private async void OpenCommandExec()
        {
            OpenFileDialog dialog = CreateOpenFileDialog();
            var ret = dialog.ShowDialog();
            if (ret != true) return;

            // Async void: the UI stays responsive while the splash shows for WaitTime, then the
            // file is read synchronously.
            await ShowSplashDialogForWait(Resources.MsgReadFile);

            // As in OpenFile(), only code 1 (a read failure) is reported here.
            int result = BlockEditorManager.Instance.OpenParams(dialog.FileName);
            if (result != 0)
            {
                // On failure the splash closes and the block, parameter and pin collections are
                // not rebuilt.
                CloseSplashDialog();
                if (result == 1) this.ShowMessageDialog(Resources.MsgErrorFailedReadFile);
                return;
            }
            CreateBlockItems();
            CreateParameterItems();
            CreatePinItems();

            CloseSplashDialog();

            // A successful load starts fresh undo and navigation histories.
            UndoManager.Instance.Initialize();
            NavigationManager.Instance.Initialize();
            UpdateButtonEnabled();
        }

        private bool CanOpenCommandExec()
        {
            return !OnMonitoring;
        }

        private OpenFileDialog CreateOpenFileDialog()
        {
            // The filter depends on the same caller flag that hides the comment button.
            return new OpenFileDialog
            {
                Filter = BlockEditorManager.Instance.IsCallPanaterm7
                                    ? Resources.ReadFileFilter
                                    : Resources.DefaultObj
            };
        }

        private async void SaveCommandExec()
        {
            // The name is asked for before the splash appears; cancelling does nothing more.
            string fileName = AskSaveFileName();
            if (fileName == null) return;

            this.ShowSplashDialog(Resources.MagSaveFile);

            BlockEditorManager.Instance.SaveParams(fileName);

            // The splash stays up for WaitTime after saving finishes before it closes.
            await this.CloseSplashDialogForWait();
        }

        /// <summary>
        /// Asks for the file to save to; null when the dialog is cancelled.
        /// </summary>
        private string AskSaveFileName()
        {
            SaveFileDialog dialog = new SaveFileDialog();

            // The suggested name is the local time as a fourteen-digit
            // year-month-day-hour-minute-second string.
            String dateTime = string.Format("{0:yyyyMMddHHmmss}", DateTime.Now);
            dialog.FileName = dateTime;

            dialog.Filter = "PANATERM ver.7 Parameter Data File|*.prm7";
            // Only a true dialog result returns the chosen path; false or null gives null.
            return dialog.ShowDialog() == true ? dialog.FileName : null;
        }

        private bool CanSaveCommandExec()
        {
            return !OnMonitoring;
        }

        /// <summary>
        /// Synchronous variant used by OnClosing, which needs the outcome: false only when the
        /// dialog is cancelled, and the splash closes immediately after saving.
        /// </summary>
        private bool SaveFileOnClosing()
        {
            string fileName = AskSaveFileName();
            if (fileName == null) return false;

            this.ShowSplashDialog(Resources.MagSaveFile);
            BlockEditorManager.Instance.SaveParams(fileName);
            this.CloseSplashDialog();
            return true;
        }

        private void CommentCommandExec()
        {
            // Delegates entirely to the manager.
            BlockEditorManager.Instance.CommentSet();
        }

        private bool CanCommentCommandExec()
        {
            return !OnMonitoring;
        }

        private async void ReadCommandExec()
        {
            // The splash shows for WaitTime before the amplifier is read; ReadAmp reports its own
            // failures.
            await ShowSplashDialogForWait(Resources.MsgReadAmp);

            ReadAmp();

            CloseSplashDialog();

            // Histories are reset even when the read failed.
            UndoManager.Instance.Initialize();
            NavigationManager.Instance.Initialize();
            UpdateButtonEnabled();
        }

        private bool CanReadCommandExec()
        {
            // Reading requires a connection and no running monitor.
            return IsOnline && !OnMonitoring;
        }

        private async void WriteCommandExec()
        {
            // Unsupported blocks prompt first; only an explicit No cancels the write.
            if (ContainUnsupported())
            {
                MessageBoxResult r = this.ShowMessageDialog(Resources.MsgBlockUnsupported, MessageTypes.Warning);
                if (r == MessageBoxResult.No) 
                    return;
            }

            this.ShowSplashDialog(Resources.MsgWriteAmp);

            // The RAM write runs synchronously while the splash is shown; the splash then stays
            // for WaitTime before any error is reported.
            bool ret = BlockEditorManager.Instance.WriteParams(Params.WriteTypes.RAM);

            await this.CloseSplashDialogForWait();

            if (!ret)
            {
                this.ShowMessageDialog(Resources.MsgWriteDisconnection, MessageTypes.Error);
            }
        }

        private bool CanWriteCommandExec()
        {
            return IsOnline && !OnMonitoring 
                && BlockEditorManager.Instance.AmpRAMSync == BlockEditorManager.SyncState.NotSync;
        }

        /// <summary>
        /// Returns true as soon as any block has the unsupported type.
        /// </summary>
        private bool ContainUnsupported()
        {
            foreach (var blockItem in BlockItems)
            {
                if(blockItem.Type == BlockItem.BlockFunctionTypes.BlockUnsupported)
                {
                    return true;
                }
            }
            return false;
        }

        private async void WriteEEPCommandExec()
        {
            // Unlike the RAM write, no unsupported-block check runs here.
            this.ShowSplashDialog(Resources.MsgWriteEEP);

            bool ret = BlockEditorManager.Instance.WriteParams(Params.WriteTypes.EEPROM);

            await this.CloseSplashDialogForWait();

            if (!ret)
            {
                this.ShowMessageDialog(Resources.MsgWriteDisconnection, MessageTypes.Error);
            }
        }

        private bool CanWriteEEPCommandExec()
        {
            // Enabled only in the SyncRAM state, so EEPROM writing becomes available once RAM is
            // in sync, while the RAM write is enabled only when it is not.
            return IsOnline && !OnMonitoring 
                && BlockEditorManager.Instance.AmpRAMSync == BlockEditorManager.SyncState.SyncRAM;
        }

        private void ExitCommandExec()
        {
            // Asks the view to close the window; the event args are null.
            CloseWindowEvent?.Invoke(this, null);
        }

        private bool CanExitCommandExec()
        {
            // Exit is always available, including during monitoring.
            return true;
        }

        private void ShowSplashDialog(string message)
        {
            // Only Message is set; splash requests carry no Type.
            ShowMessageArgs messageArgs = new ShowMessageArgs
            {
                Message = message,
            };

            ShowSplashDialogEvent?.Invoke(this, messageArgs);
        }

        /// <summary>
        /// Always returns true after WaitTime; callers await it only for the delay.
        /// </summary>
        private async Task<bool> ShowSplashDialogForWait(string message)
        {
            ShowSplashDialog(message);

            await Task.Delay(WaitTime);

            return true;
        }

        private void CloseSplashDialog()
        {
            CloseSplashDialogEvent?.Invoke(this, null);
        }

        private async Task<bool> CloseSplashDialogForWait()
        {
            // Waiting first keeps the splash visible for WaitTime after the operation that
            // preceded it.
            await Task.Delay(WaitTime);

            CloseSplashDialog();

            return true;
        }
    }
}
