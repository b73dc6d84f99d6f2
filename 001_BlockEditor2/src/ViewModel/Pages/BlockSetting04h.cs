/*
 * Presents a homing block. The method in Arg1 and the direction in Arg4 come from the block, while
 * speeds, acceleration time and the homing-needed flag come straight from device 60 parameters
 * 52–55, so they are the same for every block. Setters follow the register-with-undo, write,
 * notify pattern. Method choices shrink when BlockEditorManager.Instance.BlockVersion is 0 or 1,
 * and DirectionVisible works with DirectionHeight to hide the direction row for some methods.
 * Static helpers take 0 for high or 1 for low instead of an item, and they back the display
 * strings, GetWarning and the GetParam members.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting04h : PageVMBase
    {
        /// <summary>
        /// The block being edited, assigned by UpdateBlockItem; HomingMethod and Direction read
        /// through it.
        /// </summary>
        private BlockItem currentItem;

        /// <summary>
        /// True only while Arg5_H is 0. The setter writes 0 or 1, and any other non-zero byte also
        /// reads as false.
        /// </summary>
        public bool StopThisBlock
        {
            get
            {
                if (currentItem.Block.Arg5_H == 0)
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
                UndoManager.Instance.Do(currentItem);

                if (value)
                {
                    currentItem.Block.Arg5_H = (byte)0;
                }
                else
                {
                    currentItem.Block.Arg5_H = (byte)1;
                }
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.StopThisBlock);
            }
        }

        /// <summary>
        /// Offers only Sync as the single run type choice.
        /// </summary>
        public List<RunTypes> RunTypeItems { get { return new List<RunTypes>() { RunTypes.Sync }; } }
        public RunTypes RunType
        {
            get
            {
                return (RunTypes)currentItem.Block.Arg5_L;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_L = (byte)value;
                OnPropertyChanged(() => this.RunType);
                currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// A new list is built on each read; for BlockVersion 0 or 1 the ZphasOnly and
        /// ZphasShortcut entries are removed.
        /// </summary>
        public List<HomingMethods> HomingMethodItems
        {
            get
            {
                List<HomingMethods> items = Enum.GetValues(typeof(HomingMethods)).Cast<HomingMethods>().ToList();
                if ((BlockEditorManager.Instance.BlockVersion == 0) || (BlockEditorManager.Instance.BlockVersion == 1))
                {
                    items.Remove(HomingMethods.ZphasOnly);
                    items.Remove(HomingMethods.ZphasShortcut);
                }
                return items;
            }
        }
        public HomingMethods HomingMethod
        {
            get
            {
                return (HomingMethods)currentItem.Block.Arg1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.HomingMethod);

                // Direction Visibility
                OnPropertyChanged(() => this.DirectionVisible);  
                // DirectionHeight raises no notification of its own and is written only inside the
                // DirectionVisible getter. Raising it after DirectionVisible lets a view that has
                // just reread visibility pick up the stored height.
                OnPropertyChanged(() => this.DirectionHeight);  
            }
        }
        public List<Directions> DirectionItems { get { return Enum.GetValues(typeof(Directions)).Cast<Directions>().ToList(); } }
        public Directions Direction
        {
            get
            {
                return (Directions)currentItem.Block.Arg4;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg4 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.Direction);
            }
        }
        /// <summary>
        /// For BlockVersion 0 or 1 the row always shows at height 30. Otherwise ActualPosition and
        /// ZphasShortcut collapse it with height 0, and every other method shows it at height 30.
        /// </summary>
        public Visibility DirectionVisible
        {
            get
            {
                if ((BlockEditorManager.Instance.BlockVersion == 0) || (BlockEditorManager.Instance.BlockVersion == 1))
                {
                    this.DirectionHeight = 30;
                    return Visibility.Visible;
                }
                else if (HomingMethod == HomingMethods.ActualPosition ||
                         HomingMethod == HomingMethods.ZphasShortcut)
                {
                    this.DirectionHeight = 0;
                    return Visibility.Collapsed;
                }
                else
                {
                    this.DirectionHeight = 30;
                    return Visibility.Visible;
                }
            }
        }
        /// <summary>
        /// The default of 30 matches the visible case used before DirectionVisible is first read.
        /// </summary>
        public int DirectionHeight { get; set; } = 30;

        /// <summary>
        /// These single-entry lists give each combo box one fixed item, because speeds and times
        /// here come from parameters, not from the block.
        /// </summary>
        public List<Homings> SpeedHighItems { get { return new List<Homings>() { Homings.HomingSpeedHigh }; } }
        public string ActualSpeedHigh
        {
            get
            {
                return GetActualSpeed(0).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }
        public string ActualSpeedHighError
        {
            get
            {
                return GetActualSpeedWarningString(0);
            }
        }
        public List<Homings> SpeedLowItems { get { return new List<Homings>() { Homings.HomingSpeedLow }; } }
        public string ActualSpeedLow
        {
            get
            {
                return GetActualSpeed(1).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }
        public string ActualSpeedLowError
        {
            get
            {
                return GetActualSpeedWarningString(1);
            }
        }
        public List<Homings> AccelerationTimeItems { get { return new List<Homings>() { Homings.HomingAccelerationTime }; } }
        public string ActualAccelerationTimeHigh
        {
            get
            {
                return GetActualAccelerationTime(0).ToString("#,0.#") + " " + Resources.MillisecondUnit + " (0 to " + GetActualSpeed(0).ToString("#,0.#") + " " + BlockEditorManager.Instance.VelocityUnit + ") " + Resources.High;
            }
        }
        public string ActualAccelerationTimeLow
        {
            get
            {
                return GetActualAccelerationTime(1).ToString("#,0.#") + " " + Resources.MillisecondUnit + " (0 to " + GetActualSpeed(1).ToString("#,0.#") + " " + BlockEditorManager.Instance.VelocityUnit + ") " + Resources.Low;
            }
        }
        /// <summary>
        /// Ignores the block. It reports the zero-setting message if the acceleration time at high
        /// or low speed is zero.
        /// </summary>
        public string ActualAccelerationTimeError
        {
            get
            {
                return GetActualAccelerationTimeWarningString(currentItem);
            }
        }
        public List<Homings> HomingDisableItems { get { return new List<Homings>() { Homings.HomingDisableSetting }; } }
        public string HomingDisable
        {
            get
            {
                int destinationDevice = 60;
                int parameterNumber = 55;
                // Parameter 55 equal to 0 maps to HomingNeed, and any other value maps to
                // HomingNeedless.
                int speedLimit = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
                return speedLimit == 0 ? Resources.HomingNeed : Resources.HomingNeedless;
            }
        }

        /// <summary>
        /// None of the checks read the item, so the result is the same for every homing block under
        /// the same parameters.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            if((GetActualSpeedWarningString(0) != string.Empty) ||
               (GetActualSpeedWarningString(1) != string.Empty) ||
               (GetActualAccelerationTimeWarningString(item) != string.Empty))
            {
                return true;
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// The summary uses the method and direction labels from the block, then high speed and
        /// high acceleration time from the parameters.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((HomingMethods)item.Block.Arg1);
        }
        public static string GetParam2(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((Directions)item.Block.Arg4);
        }
        public static string GetParam3(BlockItem item)
        {
            return GetActualSpeed(0).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
        }
        public static string GetParam4(BlockItem item)
        {
            return GetActualAccelerationTime(0).ToString("#,0.#") + " " + Resources.MillisecondUnit;
        }

        public static string GetParamTitle1()
        {
            return Resources.HomingMethod;
        }
        public static string GetParamTitle2()
        {
            return Resources.HomingDirection;
        }
        public static string GetParamTitle3()
        {
            return Resources.SpeedHigh;
        }
        public static string GetParamTitle4()
        {
            return Resources.AccelerationDecelerationTimeHigh;
        }
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;
            RaiseAllPropertyChanged();
        }
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// 0 reads parameter 52, and any other value reads parameter 53. No unit scaling is
        /// applied, unlike the GetActualSpeed in BlockSetting02h.
        /// </summary>
        private static double GetActualSpeed(int speed/*0:high,1:low*/)
        {
            int destinationDevice = 60;
            int parameterNumber = speed == 0 ? 52 : 53;
            int speedLimit = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
            return speedLimit;
        }
        private static string GetActualSpeedWarningString(int speed/*0:high,1:low*/)
        {
            if (GetActualSpeed(speed).Equals(0))
            {
                return Resources.MsgErrorZeroSetting;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Parameter 54 is shared by both speeds and scaled by the chosen speed. Example: parameter
        /// 54 = 300 and high speed 2000 give 300 × 2000 / 3000 = 200.
        /// </summary>
        private static double GetActualAccelerationTime(int speed/*0:high,1:low*/)
        {
            int destinationDevice = 60;
            int parameterNumber = 54;
            int accelerationTime = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
            double actualSpeed = GetActualSpeed(speed);
            int RATE = 3000;
            return ((accelerationTime * actualSpeed) / RATE);
        }
        private static string GetActualAccelerationTimeWarningString(BlockItem item)
        {
            // A zero speed makes its time zero, so this fires whenever either speed warning does,
            // as well as when parameter 54 is zero.
            if (GetActualAccelerationTime(0).Equals(0) ||
                GetActualAccelerationTime(1).Equals(0))
            {
                return Resources.MsgErrorZeroSetting;
            }
            else
            {
                return string.Empty;
            }
        }
    }
}
