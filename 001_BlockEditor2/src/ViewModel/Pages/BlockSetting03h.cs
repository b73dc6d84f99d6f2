/*
 * Turns one block's raw Arg fields into typed settings for a move in a chosen direction. Arg4
 * holds the direction, Arg1–Arg3 hold the speed, acceleration and deceleration selectors, and the
 * halves of Arg5 hold the stop and run flags. Setters register the item with
 * UndoManager.Instance.Do, write the field, notify the item and raise change events, including the
 * Actual strings that depend on the changed selector. Static helpers map selectors to device 60
 * parameter lookups and scale them; they feed both the instance display strings and the static
 * GetWarning, GetParam and GetParamTitle members. UpdateBlockItem must set currentItem before any
 * instance property is read.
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
    public class BlockSetting03h : PageVMBase
    {
        /// <summary>
        /// The block shown on this page; it is null until UpdateBlockItem runs, and all instance
        /// properties dereference it.
        /// </summary>
        private BlockItem currentItem;

        /// <summary>
        /// Arg5_H equal to 0 means stop. The setter writes only 0 or 1, but any other non-zero byte
        /// also reads as false.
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
                // The item is passed to the undo manager while its Arg5_H still holds the old
                // value.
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
        /// Offers only Async, so the combo box has a single choice even if Arg5_L already holds
        /// another value.
        /// </summary>
        public List<RunTypes> RunTypeItems { get { return new List<RunTypes>() { RunTypes.Async }; } }
        /// <summary>
        /// The getter casts the stored low byte directly and does not restrict it to RunTypeItems.
        /// </summary>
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

        public List<Directions> DirectionItems { get { return Enum.GetValues(typeof(Directions)).Cast<Directions>().ToList(); } }
        /// <summary>
        /// Arg4 stores the direction, which GetParam1 also reads to build the summary label.
        /// </summary>
        public Directions Direction
        {
            get
            {
                return (Directions)currentItem.Block.Arg4;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                // No derived value reads Arg4, so only Direction itself is re-raised.
                currentItem.Block.Arg4 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.Direction);
            }
        }

        public List<Speeds> SpeedItems { get { return Enum.GetValues(typeof(Speeds)).Cast<Speeds>().ToList(); } }
        /// <summary>
        /// Arg1 is the Speeds selector and doubles as the device 60 parameter number read for the
        /// speed limit.
        /// </summary>
        public Speeds Speed
        {
            get
            {
                return (Speeds)currentItem.Block.Arg1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                // Both time formulas multiply by the actual speed, so changing Speed re-raises all
                // three Actual strings and all three error strings.
                OnPropertyChanged(() => this.Speed);

                // Actual Speed
                OnPropertyChanged(() => this.ActualSpeed);

                // Actual A.T.
                OnPropertyChanged(() => this.ActualAccelerationTime);

                // Actual D.T.
                OnPropertyChanged(() => this.ActualDecelerationTime);

                // Actual Speed Error
                OnPropertyChanged(() => this.ActualSpeedError);

                // Actual A.T. Error
                OnPropertyChanged(() => this.ActualAccelerationTimeError);

                // Actual D.T. Error
                OnPropertyChanged(() => this.ActualDecelerationTimeError);
            }
        }
        public string ActualSpeed
        {
            get
            {
                // The '#,0.#' format keeps one decimal at most with group separators, so 150.0
                // prints "150" and 2500.25 prints "2,500.3".
                return GetActualSpeed(currentItem).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }
        public string ActualSpeedError
        {
            get
            {
                return GetActualSpeedWarningString(currentItem);
            }
        }

        public List<AccelerationTimes> AccelerationTimeItems { get { return Enum.GetValues(typeof(AccelerationTimes)).Cast<AccelerationTimes>().ToList(); } }
        /// <summary>
        /// Arg2 selects the acceleration time parameter at offset 16 from the selector.
        /// </summary>
        public AccelerationTimes AccelerationTime
        {
            get
            {
                return (AccelerationTimes)currentItem.Block.Arg2;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg2 = (byte)value;
                currentItem.ParameterChanged();
                // Speed and deceleration do not depend on Arg2, so only the acceleration outputs
                // need a refresh.
                OnPropertyChanged(() => this.AccelerationTime);

                // Actual A.T.
                OnPropertyChanged(() => this.ActualAccelerationTime);

                // Actual A.T. Error
                OnPropertyChanged(() => this.ActualAccelerationTimeError);
            }
        }
        public string ActualAccelerationTime
        {
            get
            {
                // Combines the computed time with the 0-to-speed range it applies to, reading the
                // actual speed a second time for the label.
                return GetActualAccelerationTime(currentItem).ToString("#,0.#") + " " + Resources.MillisecondUnit + " (0 to " + GetActualSpeed(currentItem).ToString("#,0.#") + " " + BlockEditorManager.Instance.VelocityUnit +")";
            }
        }
        public string ActualAccelerationTimeError
        {
            get
            {
                return GetActualAccelerationTimeWarningString(currentItem);
            }
        }

        public List<DecelerationTimes> DecelerationTimeItems { get { return Enum.GetValues(typeof(DecelerationTimes)).Cast<DecelerationTimes>().ToList(); } }
        /// <summary>
        /// Arg3 selects the deceleration time parameter at offset 32 from the selector.
        /// </summary>
        public DecelerationTimes DecelerationTime
        {
            get
            {
                return (DecelerationTimes)currentItem.Block.Arg3;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg3 = (byte)value;
                currentItem.ParameterChanged();
                // Only the deceleration outputs read Arg3, so they are the only derived values
                // re-raised.
                OnPropertyChanged(() => this.DecelerationTime);

                // Actual D.T.
                OnPropertyChanged(() => this.ActualDecelerationTime);

                // Actual D.T. Error
                OnPropertyChanged(() => this.ActualDecelerationTimeError);
            }
        }
        public string ActualDecelerationTime
        {
            get
            {
                return GetActualDecelerationTime(currentItem).ToString("#,0.#") + " " + Resources.MillisecondUnit + " (" + GetActualSpeed(currentItem).ToString("#,0.#") + " to 0 " + BlockEditorManager.Instance.VelocityUnit + ")";
            }
        }
        public string ActualDecelerationTimeError
        {
            get
            {
                return GetActualDecelerationTimeWarningString(currentItem);
            }
        }

        /// <summary>
        /// A warning helper returns non-empty only for a zero result, so this reports true whenever
        /// speed, acceleration time or deceleration time is zero.
        /// </summary>
        public static bool GetWarning(BlockItem item)
        {
            if ((GetActualSpeedWarningString(item) != string.Empty) ||
               (GetActualAccelerationTimeWarningString(item) != string.Empty) ||
               (GetActualDecelerationTimeWarningString(item) != string.Empty))
            {
                return true;
            }
            else
            {
                return false;
            }
        }
        /// <summary>
        /// Summary values 1–4 are the direction's display label, then speed, acceleration time and
        /// deceleration time, each built from the given item.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((Directions)item.Block.Arg4);
        }
        public static string GetParam2(BlockItem item)
        {
            return GetActualSpeed(item).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
        }
        public static string GetParam3(BlockItem item)
        {
            return GetActualAccelerationTime(item).ToString("#,0.#") + " " + Resources.MillisecondUnit;
        }
        public static string GetParam4(BlockItem item)
        {
            return GetActualDecelerationTime(item).ToString("#,0.#") + " " + Resources.MillisecondUnit;
        }
        
        /// <summary>
        /// Each title matches the GetParam value of the same number.
        /// </summary>
        public static string GetParamTitle1()
        {
            return Resources.Direction;
        }
        public static string GetParamTitle2()
        {
            return Resources.TargetSpeed;
        }
        public static string GetParamTitle3()
        {
            return Resources.AccelerationTime;
        }
        public static string GetParamTitle4()
        {
            return Resources.DecelerationTime;
        }
        /// <summary>
        /// Rebinding to a new block re-raises every property, so the view rereads all Arg-backed
        /// and derived values.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;
            RaiseAllPropertyChanged();
        }
        /// <summary>
        /// Re-raises everything, because any Actual string may depend on the changed parameters.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Parameter number equals Arg1. The value is multiplied by 0.1 when parameter 64 is 1 and
        /// left unchanged for 0 or any other code. Example: parameter value 800 with code 0 gives
        /// 800.
        /// </summary>
        private static double GetActualSpeed(BlockItem item)
        {
            int destinationDevice = 60;
            int parameterNumber=item.Block.Arg1;
            int speedLimit = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
            int speedUnitConfig = BlockEditorManager.Instance.Params.GetParameterValue(60, 64);
            double speedUnit = 1;
            switch (speedUnitConfig)
            {
                case 0:
                    speedUnit = 1;              // 1 * speedlimit
                    break;
                case 1:
                    speedUnit = 0.1;            // 0.1 * speedlimit
                    break;
            }
            return speedLimit * speedUnit;
        }
        private static string GetActualSpeedWarningString(BlockItem item)
        {
            // The comparison is with exactly zero, so tiny non-zero speeds that display as "0"
            // produce no message.
            if(GetActualSpeed(item).Equals(0))
            {
                return Resources.MsgErrorZeroSetting;
            }
            else
            {
                return string.Empty;
            }
        }
        
        /// <summary>
        /// Reads parameter Arg2 + 16 and the unit code in parameter 56. Codes 1 and 5 give 0.1 and
        /// 0.5, codes 100 and 1000 give 10 and 100, and codes 0, 10 and anything else give 1.
        /// </summary>
        private static double GetActualAccelerationTime(BlockItem item)
        {
            int destinationDevice = 60;
            int parameterNumber = item.Block.Arg2 + 16;
            int accelerationTimeSetting = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
            double actualSpeed = GetActualSpeed(item);
            int accelerationTimeUnitConfig = BlockEditorManager.Instance.Params.GetParameterValue(60, 56);
            int RATE = 3000;
            double accelerationTimeUnit = 1;
            switch (accelerationTimeUnitConfig)
            {
                case 0:
                    accelerationTimeUnit = 1;
                    break;
                case 1:
                    accelerationTimeUnit = 0.1;
                    break;
                case 5:
                    accelerationTimeUnit = 0.5;
                    break;
                case 10:
                    accelerationTimeUnit = 1;
                    break;
                case 100:
                    accelerationTimeUnit = 10;
                    break;
                case 1000:
                    accelerationTimeUnit = 100;
                    break;
            }
            // Computed in double. Example: setting 50, speed 3000, factor 10 gives 50 × 3000 × 10
            // / 3000 = 500.
            return ((accelerationTimeSetting * actualSpeed * accelerationTimeUnit) / RATE);
        }
        private static string GetActualAccelerationTimeWarningString(BlockItem item)
        {
            // A zero time setting or a zero actual speed both lead here.
            if (GetActualAccelerationTime(item).Equals(0))
            {
                return Resources.MsgErrorZeroSetting;
            }
            else
            {
                return string.Empty;
            }
        }
        
        /// <summary>
        /// Same scheme as acceleration but with parameter Arg3 + 32 and the unit code in parameter
        /// 57; Arg3 = 0 reads parameter 32.
        /// </summary>
        private static double GetActualDecelerationTime(BlockItem item)
        {
            int destinationDevice = 60;
            int parameterNumber = item.Block.Arg3 + 32;
            int decelerationTimeSetting = BlockEditorManager.Instance.Params.GetParameterValue(destinationDevice, parameterNumber);
            double actualSpeed = GetActualSpeed(item);
            int decelerationTimeUnitConfig = BlockEditorManager.Instance.Params.GetParameterValue(60, 57);
            int RATE = 3000;
            double decelerationTimeUnit = 1;
            switch (decelerationTimeUnitConfig)
            {
                case 0:
                    decelerationTimeUnit = 1;
                    break;
                case 1:
                    decelerationTimeUnit = 0.1;
                    break;
                case 5:
                    decelerationTimeUnit = 0.5;
                    break;
                case 10:
                    decelerationTimeUnit = 1;
                    break;
                case 100:
                    decelerationTimeUnit = 10;
                    break;
                case 1000:
                    decelerationTimeUnit = 100;
                    break;
            }
            // Example: setting 30, speed 600, factor 0.5 gives 30 × 600 × 0.5 / 3000 = 3.
            return ((decelerationTimeSetting * actualSpeed * decelerationTimeUnit) / RATE);
        }
        private static string GetActualDecelerationTimeWarningString(BlockItem item)
        {
            // This also fires whenever the actual speed is zero, because the speed is a factor of
            // the result.
            if (GetActualDecelerationTime(item).Equals(0))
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
