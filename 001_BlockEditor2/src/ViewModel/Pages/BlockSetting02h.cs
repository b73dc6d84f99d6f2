/*
 * Turns one block's raw Arg fields into typed, bindable settings for a move to a target position.
 * Arg7 holds the position, Arg1–Arg3 hold the speed, acceleration and deceleration selectors, and
 * the two halves of Arg5 hold the stop and run flags. Each setter hands the item to
 * UndoManager.Instance.Do, writes the field, calls the item's ParameterChanged and raises
 * notifications, including the derived Actual strings that read the changed selector. The Actual
 * values come from static helpers that use a selector as a device 60 parameter number and scale
 * the result by unit parameters; the same helpers back GetWarning and the GetParam/GetParamTitle
 * pairs, which work without an instance. UpdateBlockItem must run before any instance property is
 * read, because each one dereferences currentItem.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting02h : PageVMBase
    {
        /// <summary>
        /// The block being edited; it stays null until UpdateBlockItem assigns it, and every
        /// instance property reads through it.
        /// </summary>
        private BlockItem currentItem;

        /// <summary>
        /// A new list holding every RunTypes value is built on each read to serve as the combo box
        /// source.
        /// </summary>
        public List<RunTypes> RunTypeItems { get { return Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList(); } }
        /// <summary>
        /// True only when the high byte of Arg5 is 0. Any non-zero byte reads as false, while the
        /// setter only ever writes 0 or 1.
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
                // The item reaches the undo manager before Arg5_H is touched, so it is handed over
                // in its pre-edit state; the other setters keep the same order.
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
        /// The raw low byte of Arg5 is cast straight to RunTypes, with no check that the byte is a
        /// defined member.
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

        /// <summary>
        /// Arg7 is unsigned and is converted with plain casts in both directions, int for the view
        /// and uint for storage.
        /// </summary>
        public int Position
        {
            get
            {
                return (int)currentItem.Block.Arg7;
            }
            set
            {
                // Returns early when the value is unchanged, so re-entering the same position
                // records no undo step and raises no notifications.
                if ((int)currentItem.Block.Arg7 == value)
                {
                    return;
                }
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg7 = (uint)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => this.Position);
            }
        }

        public List<Speeds> SpeedItems { get { return Enum.GetValues(typeof(Speeds)).Cast<Speeds>().ToList(); } }
        /// <summary>
        /// Arg1 holds the Speeds selector, and GetActualSpeed uses it directly as the device 60
        /// parameter number.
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
                // Speed feeds every derived value, because both time formulas multiply by the
                // actual speed, so all six Actual strings and their error strings are re-raised
                // after the property's own notification.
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
                // The '#,0.#' format adds group separators and keeps at most one decimal, so
                // 1234.56 shows as "1,234.6"; the velocity unit follows in brackets.
                return GetActualSpeed(currentItem).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }
        public string ActualSpeedError
        {
            get
            {
                // Empty while the actual speed is non-zero, otherwise the zero-setting message.
                return GetActualSpeedWarningString(currentItem);
            }
        }

        public List<AccelerationTimes> AccelerationTimeItems { get { return Enum.GetValues(typeof(AccelerationTimes)).Cast<AccelerationTimes>().ToList(); } }
        /// <summary>
        /// Arg2 selects the acceleration time parameter, which GetActualAccelerationTime offsets by
        /// 16.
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
                // Only the acceleration outputs are re-raised, since speed and deceleration do not
                // read Arg2.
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
                // Shows the computed time together with the speed range it covers, so it also
                // calls GetActualSpeed.
                return GetActualAccelerationTime(currentItem).ToString("#,0.#") + " " + Resources.MillisecondUnit + " (0 to " + GetActualSpeed(currentItem).ToString("#,0.#") + " " + BlockEditorManager.Instance.VelocityUnit + ")";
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
        /// Each warning helper returns either an empty string or the zero-setting message, so this
        /// is true exactly when speed, acceleration time or deceleration time computes to zero.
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
        /// GetParam1 to GetParam4 pair by number with GetParamTitle1 to GetParamTitle4: position in
        /// command units, then speed, acceleration time and deceleration time. All of them read the
        /// item passed in, not currentItem.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return ((int)item.Block.Arg7).ToString("#,0") + " [" + Resources.CommandUnit + "]";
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
        /// The titles are fixed resource strings, and each one labels the GetParam value with the
        /// same number.
        /// </summary>
        public static string GetParamTitle1()
        {
            return Resources.TargetPosition;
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
        /// Switches the page to another block and re-raises every property, so bindings reread from
        /// the new item.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;
            RaiseAllPropertyChanged();
        }
        /// <summary>
        /// All properties are re-raised rather than a subset, because any Actual value may depend
        /// on parameters that have changed.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Reads the device 60 parameter whose number equals Arg1, then scales it by the code in
        /// parameter 64. Code 0 keeps the value, 1 multiplies it by 0.1, and any other code leaves
        /// the factor at 1. Example: Arg1 = 3, parameter 3 = 1500, parameter 64 = 1 gives 150.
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
            // The double is compared with exactly zero, so a speed such as 0.04 still shows as "0"
            // but raises no message.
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
        /// Uses parameter Arg2 + 16 as the time setting, so Arg2 = 2 reads parameter 18, and scales
        /// it by the code in parameter 56. Codes 0 and 10 both give a factor of 1, and unlisted
        /// codes also keep 1.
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
            // The product is computed in double, so large settings do not overflow int. Example:
            // setting 100, speed 1500, factor 0.1 gives 100 × 1500 × 0.1 / 3000 = 5. A zero speed
            // makes this zero as well.
            return ((accelerationTimeSetting * actualSpeed * accelerationTimeUnit) / RATE);
        }
        private static string GetActualAccelerationTimeWarningString(BlockItem item)
        {
            // A zero comes either from a zero time setting or from a zero actual speed, so a zero
            // speed also triggers this message.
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
        /// Mirrors the acceleration calculation using parameter Arg3 + 32 and the unit code in
        /// parameter 57, so Arg3 = 1 reads parameter 33.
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
            // Example: setting 200, speed 150, factor 1 gives 200 × 150 × 1 / 3000 = 10.
            return ((decelerationTimeSetting * actualSpeed * decelerationTimeUnit) / RATE);
        }
        private static string GetActualDecelerationTimeWarningString(BlockItem item)
        {
            // Like the acceleration check, this also fires whenever the actual speed is zero.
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
