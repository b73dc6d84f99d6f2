/*
 * Edits a timed block: a stop flag and a run type share Arg5, and a duration in milliseconds is
 * held in Arg7. Property setters record undo before writing and then raise notifications, and Time
 * skips all of that when the value is unchanged. UpdateBlockItem must be called first because
 * every property goes through the held item. The static GetParam methods render the duration for
 * summary views.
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
    public class BlockSetting07h : PageVMBase
    {
        private BlockItem currentItem;

        public bool StopThisBlock
        {
            get
            {
                // Zero reads as stop, and any nonzero value reads as not stopped.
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

        public List<RunTypes> RunTypeItems => Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList();

        public RunTypes RunType
        {
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)value;
                // The description text changes with the run type, so it is raised first; RunType
                // itself is then raised through ValuesChanged.
                this.OnPropertyChanged(() => this.RunTypeInformation);
                ValuesChanged();
                this.currentItem.ParameterChanged();
            }
        }

        public string RunTypeInformation
        {
            get
            {
                switch (this.RunType)
                {
                    case RunTypes.Async:
                        // Each run type has its own description on this page.
                        return Resources.RunTypesAsyncInformation07hMsg;
                    case RunTypes.Sync:
                        return Resources.RunTypesSyncInformation07hMsg;
                    default:
                        return string.Empty;
                }
            }
        }

        public int Time
        {
            get
            {
                // Convert.ToInt32 throws OverflowException if the stored value exceeds
                // int.MaxValue.
                return Convert.ToInt32(this.currentItem.Block.Arg7);
            }
            set
            {
                // Returning early on an equal value keeps an edit that changes nothing from adding
                // an undo step. A negative value makes Convert.ToUInt32 throw OverflowException
                // here, before anything is recorded.
                if (this.currentItem.Block.Arg7 == Convert.ToUInt32(value))
                {
                    return;
                }
                else
                {
                    UndoManager.Instance.Do(this.currentItem);
                    this.currentItem.Block.Arg7 = Convert.ToUInt32(value);
                    this.currentItem.ParameterChanged();
                    this.OnPropertyChanged(() => this.Time);
                }
            }
        }

        public string TimeUint
        {
            get
            {
                return Resources.MillisecondUnit;
            }
        }

        public static string GetParam1(BlockItem item)
        {
            // A stored 1500, for example, renders as "1500" followed by a space and the
            // millisecond unit, with no thousands separator.
            return Convert.ToInt32(item.Block.Arg7).ToString() + " " + Resources.MillisecondUnit;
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
            return Resources.Time;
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
        /// Replaces the edited item and refreshes every binding.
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

        /// <summary>
        /// Raises only the RunType notification; the setter raises RunTypeInformation separately.
        /// </summary>
        private void ValuesChanged()
        {
            this.OnPropertyChanged(() => this.RunType);
        }
    }
}
