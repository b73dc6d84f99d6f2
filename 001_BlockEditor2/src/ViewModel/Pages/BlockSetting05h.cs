/*
 * Exposes one block's settings for editing: a stop flag in the high half of Arg5, a run type in
 * its low half, and a stop mode in Arg1. UpdateBlockItem must run first, because every property
 * reads or writes through the held item. Each setter follows the same order: it hands the item to
 * UndoManager, writes the field, lets the item announce the change, then raises notification. The
 * static GetParam and GetParamTitle methods build summary text from any item and fill only the
 * first slot.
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
    public class BlockSetting05h : PageVMBase
    {
        /// <summary>
        /// Null until UpdateBlockItem is called, and the property getters dereference it without a
        /// check.
        /// </summary>
        private BlockItem currentItem;

        public bool StopThisBlock
        {
            get
            {
                // Zero means stop, and any nonzero value reads as false, not only the 1 that the
                // setter writes.
                if(this.currentItem.Block.Arg5_H == 0)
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
                // This runs before the write, so whatever UndoManager takes from the item is the
                // state before this edit.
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
        /// Only Sync is offered, and a new list is built on each read.
        /// </summary>
        public List<RunTypes> RunTypeItems => new List<RunTypes>() { RunTypes.Sync };
        public RunTypes RunType
        {
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)value;
                this.currentItem.ParameterChanged();

                this.OnPropertyChanged(() => this.RunType);
            }
        }
        public List<StopModes> StopModeItems => Enum.GetValues(typeof(StopModes)).Cast<StopModes>().ToList();

        public StopModes StopMode
        {
            get { return (StopModes)this.currentItem.Block.Arg1; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg1 = (byte)value;
                this.currentItem.ParameterChanged();

                // StopModeInformation is derived from Arg1, so it is raised alongside StopMode.
                this.OnPropertyChanged(() => this.StopModeInformation);
                this.OnPropertyChanged(() => this.StopMode);
            }
        }
        public string StopModeInformation
        {
            get
            {
                switch (this.StopMode)
                {
                    case StopModes.DecelerationStop:
                        return Resources.StopModeInfoDecelerationStop;
                    case StopModes.ImmediatelyStop:
                        return Resources.StopModeInfoImmediatelyStop;
                    // Any other StopModes value gets no description.
                    default:
                        return string.Empty;
                }
            }
        }

        public static string GetParam1(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((StopModes)item.Block.Arg1);
        }

        /// <summary>
        /// Slots two to four are unused on this page, so both the value and the title come back
        /// empty.
        /// </summary>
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
            return Resources.StopMode;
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
        /// Swaps the edited item and raises change notification for every property so that bound
        /// controls reread it.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            this.currentItem = selected;

            this.RaiseAllPropertyChanged();
        }

        public override void ParameterChanged()
        {
            this.RaiseAllPropertyChanged();
        }
    }
}
