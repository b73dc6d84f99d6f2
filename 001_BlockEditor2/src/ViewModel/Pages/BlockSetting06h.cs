/*
 * Edits a block that carries a stop flag and a run type in the halves of Arg5, a direction in Arg4
 * and a speed selector in Arg1. The speed shown is not Arg1 itself. GetActualSpeed uses Arg1 as a
 * parameter index into the editor's parameter table and scales the result by a unit parameter, and
 * both the display text and the zero-speed warning come from that figure. UpdateBlockItem must be
 * called before any property is read. Setters record undo, write the field, notify the item, then
 * raise notifications for the changed property and for anything derived from it.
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
    public class BlockSetting06h : PageVMBase
    {
        private BlockItem currentItem;

        public bool StopThisBlock
        {
            get
            {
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
                // This is called before the write so that the undo step sees the previous value.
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
        /// Offers every declared RunTypes value, and a new list is built on each read.
        /// </summary>
        public List<RunTypes> RunTypeItems => Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList();

        public RunTypes RunType
        {
            get { return (RunTypes)this.currentItem.Block.Arg5_L; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg5_L = (byte)value;
                // RunTypeInformation depends on Arg5_L, so it is refreshed together with RunType.
                this.OnPropertyChanged(() => this.RunTypeInformation);
                this.OnPropertyChanged(() => this.RunType);
                this.currentItem.ParameterChanged();
            }
        }

        public string RunTypeInformation
        {
            get
            {
                switch (this.RunType)
                {
                    // Async has no description on this page, and only Sync shows a message.
                    case RunTypes.Async:
                        return string.Empty;
                    case RunTypes.Sync:
                        return Resources.RunTypesSyncInformation06hMsg;
                    default:
                        return string.Empty;
                }
            }
        }

        public List<Directions> DirectionItems => Enum.GetValues(typeof(Directions)).Cast<Directions>().ToList();

        public Directions Direction
        {
            get { return (Directions)this.currentItem.Block.Arg4; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg4 = (byte)value;
                this.currentItem.ParameterChanged();

                this.OnPropertyChanged(() => this.Direction);
            }
        }

        public string DirectionInformation
        {
            get
            {
                // This is fixed text and does not depend on the chosen direction.
                return Resources.DirectionInformationMsg;
            }
        }

        public List<Speeds> SpeedItems => Enum.GetValues(typeof(Speeds)).Cast<Speeds>().ToList();

        public Speeds Speed
        {
            get { return (Speeds)this.currentItem.Block.Arg1; }
            set
            {
                UndoManager.Instance.Do(this.currentItem);
                this.currentItem.Block.Arg1 = (byte)value;
                this.currentItem.ParameterChanged();

                this.OnPropertyChanged(() => this.Speed);
                // ActualSpeed and ActualSpeedError are both computed from Arg1, so they are raised
                // again whenever Speed changes; otherwise the view shows stale text.
                this.OnPropertyChanged(() => this.ActualSpeed);
                this.OnPropertyChanged(() => this.ActualSpeedError);
            }
        }

        public string ActualSpeed
        {
            get
            {
                // Formats with thousands separators and at most one decimal: 1234.5 gives
                // "1,234.5" and 25.0 gives "25". The velocity unit is then appended in brackets.
                return GetActualSpeed(this.currentItem).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }
        public string ActualSpeedError
        {
            get
            {
                return GetActualSpeedWarningString(this.currentItem);
            }
        }


        /// <summary>
        /// True only when the computed speed is exactly zero.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            return (GetActualSpeedWarningString(item) != string.Empty);
        }

        public static string GetParam1(BlockItem item)
        {
            return GetActualSpeed(item).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
        }

        public static string GetParam2(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((Directions)item.Block.Arg4);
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
            return Resources.TargetSpeed;
        }

        public static string GetParamTitle2()
        {
            return Resources.Direction;
        }

        public static string GetParamTitle3()
        {
            return string.Empty;
        }

        public static string GetParamTitle4()
        {
            return string.Empty;
        }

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
        /// Looks up the parameter stored under index Arg1 and multiplies it by the step size that a
        /// second parameter selects. With a stored value of 250 and a unit setting of 1, the result
        /// is 250 * 0.1 = 25.0; with a unit setting of 0, it is 250.0.
        /// </summary>
        private static double GetActualSpeed(BlockItem item)
        {
            int blockId = 60;
            int arg1 = item.Block.Arg1;
            // Arg1 is the Speed.
            int value = BlockEditorManager.Instance.Params.GetParameterValue(blockId, arg1);

            int unit = BlockEditorManager.Instance.Params.GetParameterValue(60, 64);
            double doubleUnit = 1.0;
            switch (unit)
            {
                case 0:
                    doubleUnit = 1.0;  // r/s
                    break;
                case 1:
                    doubleUnit = 0.1;  // 0.1r/s
                    break;
                // Unrecognised unit settings fall back to whole steps.
                default:
                    doubleUnit = 1.0;  // r/s
                    break;
            }

            return (value * doubleUnit);
        }

        private static string GetActualSpeedWarningString(BlockItem item)
        {
            // The product is an int times 1.0 or 0.1, so it equals 0.0 only when the stored
            // parameter value is 0.
            if (GetActualSpeed(item).Equals(0.0) == false)
            {
                return string.Empty;
            }
            else
            {
                return Resources.MsgErrorZeroSetting;
            }
        }
    }
}
