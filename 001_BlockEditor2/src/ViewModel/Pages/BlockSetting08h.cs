/*
 * Edits a block that sets six pin states, packed two per argument into the high and low halves of
 * Arg1, Arg2 and Arg3, alongside the stop flag and run type in Arg5. The six B_Ctrl properties and
 * the six GetParam methods use the same mapping, so moving a pin to a different half means
 * changing both. Each pin setter hands the item to UndoManager before writing, calls the item's
 * ParameterChanged, then raises its own notification. UpdateBlockItem has to run before any
 * property is read.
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
    public class BlockSetting08h : PageVMBase
    {
        /// <summary>
        /// Set only by UpdateBlockItem, and until then every property access dereferences null.
        /// </summary>
        private BlockItem currentItem;

        public bool StopThisBlock
        {
            get
            {
                // Only zero reads as stop; the setter writes 0 or 1, but any nonzero value reads
                // as false.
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
        /// Lists all declared RunTypes values, with a fresh list built on each read.
        /// </summary>
        public List<RunTypes> RunTypeItems => Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList();

        public RunTypes RunType
        {
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)value;
                // Here RunType is raised before the item is told of the change, the reverse of the
                // order in the pin setters.
                this.OnPropertyChanged(() => this.RunType);
                this.currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// A shared item source for all six pin selectors.
        /// </summary>
        public List<PinStates> PinStateItems => Enum.GetValues(typeof(PinStates)).Cast<PinStates>().ToList();

        public PinStates B_Ctrl1
        {
            // Pin 1 is in the high half of Arg1 and pin 2 in its low half, and so on up to pin 6
            // in the low half of Arg3.
            get { return (PinStates)this.currentItem.Block.Arg1_H; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                // The enum is narrowed to a byte to fit its half-argument slot.
                this.currentItem.Block.Arg1_H = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl1);
            }
        }
        public PinStates B_Ctrl2
        {
            get { return (PinStates)this.currentItem.Block.Arg1_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg1_L = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl2);
            }
        }
        public PinStates B_Ctrl3
        {
            get { return (PinStates)this.currentItem.Block.Arg2_H; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg2_H = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl3);
            }
        }
        public PinStates B_Ctrl4
        {
            get { return (PinStates)this.currentItem.Block.Arg2_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg2_L = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl4);
            }
        }
        public PinStates B_Ctrl5
        {
            get { return (PinStates)this.currentItem.Block.Arg3_H; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg3_H = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl5);
            }
        }
        public PinStates B_Ctrl6
        {
            get { return (PinStates)this.currentItem.Block.Arg3_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg3_L = (byte)value;
                this.currentItem.ParameterChanged();
                this.OnPropertyChanged(() => this.B_Ctrl6);
            }
        }


        /// <summary>
        /// Summary slots 1 to 6 map to pins 1 to 6 in the same order as the B_Ctrl properties, and
        /// each shows the enum's display label.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg1_H);
        }
        public static string GetParam2(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg1_L);
        }
        public static string GetParam3(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg2_H);
        }
        public static string GetParam4(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg2_L);
        }
        public static string GetParam5(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg3_H);
        }
        public static string GetParam6(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((PinStates)item.Block.Arg3_L);
        }
        /// <summary>
        /// Titles pair with GetParam1 to GetParam6 by number, and this page fills six slots where
        /// the other pages fill four.
        /// </summary>
        public static string GetParamTitle1()
        {
            return Resources.B_Ctrl1;
        }
        public static string GetParamTitle2()
        {
            return Resources.B_Ctrl2;
        }
        public static string GetParamTitle3()
        {
            return Resources.B_Ctrl3;
        }
        public static string GetParamTitle4()
        {
            return Resources.B_Ctrl4;
        }
        public static string GetParamTitle5()
        {
            return Resources.B_Ctrl5;
        }

        public static string GetParamTitle6()
        {
            return Resources.B_Ctrl6;
        }

        /// <summary>
        /// Replacing the item without raising every property would leave the six pin selectors
        /// showing the previous block's states.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            this.currentItem = selected;

            this.RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Raises every property again so that bindings reread all six pin halves and the Arg5
        /// fields.
        /// </summary>
        public override void ParameterChanged()
        {
            this.RaiseAllPropertyChanged();
        }
    }
}
