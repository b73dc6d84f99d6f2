/*
 * Edits one selected BlockItem's raw block arguments and shows the real values they select from
 * the parameter table. Each setter passes the item to UndoManager.Instance.Do before changing an
 * Arg field, then calls the item's ParameterChanged and raises notifications for the property and
 * the display strings derived from it. The speed, acceleration and deceleration arguments index
 * into area 60 of BlockEditorManager.Instance.Params, and static helpers turn them into numbers,
 * warnings and column strings for any item. UpdateBlockItem must run before any instance property
 * is read, since the getters dereference currentItem unchecked.
 */
using BlockEditor2.Model;
using BlockEditor2.ViewModel.Pages;
using SolveRex.ViewModel;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace BlockEditor2.ViewModel.Pages {
    /// <summary>
    /// 01hブロック設定
    /// </summary>
    public class BlockSetting01h : PageVMBase {
        /// <summary>
        /// Item whose Block arguments every instance property reads and writes; it is set only by
        /// UpdateBlockItem.
        /// </summary>
        private BlockItem currentItem;

        /// <summary>
        /// ブロック停止
        /// </summary>
        public bool StopThisBlock {
            // Arg5_H is read as a stop flag: 0 means stopped, and any nonzero value means not
            // stopped.
            get {
                if (currentItem.Block.Arg5_H == 0) {
                    return true;
                }
                return false;
            }
            // Writing false always stores 1, whatever nonzero value was there before.
            set {
                UndoManager.Instance.Do(currentItem);
                if (value) {
                    currentItem.Block.Arg5_H = 0;
                } else {
                    currentItem.Block.Arg5_H = 1;
                }
                currentItem.ParameterChanged();
                OnPropertyChanged(() => StopThisBlock);
            }
        }

        /// <summary>
        /// RUNタイプリスト
        /// </summary>
        public List<RunTypes> RunTypeItems => Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList();

        /// <summary>
        /// RUNタイプ選択
        /// </summary>
        public RunTypes RunType {
            get {
                // Arg5_L holds the enum's underlying value; a byte with no named RunTypes member
                // is still cast and returned as is.
                return (RunTypes)currentItem.Block.Arg5_L;
            }
            set {
                // Unlike Distance, there is no equality check, so selecting the current value
                // again still calls Do and ParameterChanged.
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg5_L = (byte)value;
                OnPropertyChanged(() => RunType);
                currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// 移動距離
        /// </summary>
        public int Distance {
            get {
                // Arg7 is a UInt32; in an unchecked context, values above int.MaxValue read back
                // as negative numbers.
                return (int)currentItem.Block.Arg7;
            }
            set {
                // Returning early when nothing changed keeps Do and ParameterChanged from running
                // for an unchanged value.
                if ((int)currentItem.Block.Arg7 == value) return;

                UndoManager.Instance.Do(currentItem);
                // A negative input wraps on the cast: for example, -1 is stored as 4294967295 and
                // reads back as -1.
                currentItem.Block.Arg7 = (UInt32)value;
                OnPropertyChanged(() => Distance);
                currentItem.ParameterChanged();
            }
        }

        /// <summary>
        /// 速度リスト
        /// </summary>
        public List<Speeds> SpeedItems => Enum.GetValues(typeof(Speeds)).Cast<Speeds>().ToList();

        /// <summary>
        /// 速度選択
        /// </summary>
        public Speeds Speed {
            get {
                return (Speeds)currentItem.Block.Arg1;
            }
            set {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => Speed);
                // All actual-value strings are refreshed, not just ActualSpeed, because the
                // acceleration and deceleration times are computed from the actual speed.
                OnPropertyChanged(() => ActualSpeed);
                OnPropertyChanged(() => ActualAccelerationTime);
                OnPropertyChanged(() => ActualDecelerationTime);
                OnPropertyChanged(() => ActualSpeedError);
                OnPropertyChanged(() => ActualAccelerationTimeError);
                OnPropertyChanged(() => ActualDecelerationTimeError);
            }
        }

        /// <summary>
        /// 速度実値
        /// </summary>
        public string ActualSpeed {
            get {
                // The "#,0.#" format gives grouping separators and at most one decimal, so 1234.56
                // becomes "1,234.6" under a culture with comma grouping.
                return GetActualSpeed(currentItem).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
            }
        }

        /// <summary>
        /// 速度実値文言
        /// </summary>
        public string ActualSpeedError {
            get {
                return GetActualSpeedWarningString(currentItem);
            }
        }

        /// <summary>
        /// 加速時間リスト
        /// </summary>
        public List<AccelerationTimes> AccelerationTimeItems => Enum.GetValues(typeof(AccelerationTimes)).Cast<AccelerationTimes>().ToList();

        /// <summary>
        /// 加速時間選択
        /// </summary>
        public AccelerationTimes AccelerationTime {
            get {
                return (AccelerationTimes)currentItem.Block.Arg2;
            }
            set {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg2 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => AccelerationTime);
                // Only the acceleration strings depend on Arg2, so the speed and deceleration
                // strings are not raised.
                OnPropertyChanged(() => ActualAccelerationTime);
                OnPropertyChanged(() => ActualAccelerationTimeError);
            }
        }

        /// <summary>
        /// 加速時間実値
        /// </summary>
        public string ActualAccelerationTime {
            get {
                // Shows the acceleration time followed by the span it covers, from 0 up to the
                // actual speed, both in the same "#,0.#" format.
                return GetActualAccelerationTime(currentItem).ToString("#,0.#") + " " + Properties.Resources.MillisecondUnit + " (0 to " + GetActualSpeed(currentItem).ToString("#,0.#") + " " + BlockEditorManager.Instance.VelocityUnit + ")";
            }
        }

        /// <summary>
        /// 加速時間実値文言
        /// </summary>
        public string ActualAccelerationTimeError {
            get {
                return GetActualAccelerationTimeWarningString(currentItem);
            }
        }

        /// <summary>
        /// 減速時間リスト
        /// </summary>
        public List<DecelerationTimes> DecelerationTimeItems => Enum.GetValues(typeof(DecelerationTimes)).Cast<DecelerationTimes>().ToList();

        /// <summary>
        /// 減速時間選択
        /// </summary>
        public DecelerationTimes DecelerationTime {
            get {
                return (DecelerationTimes)currentItem.Block.Arg3;
            }
            set {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg3 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => DecelerationTime);
                OnPropertyChanged(() => ActualDecelerationTime);
                OnPropertyChanged(() => ActualDecelerationTimeError);
            }
        }

        /// <summary>
        /// 減速時間実値
        /// </summary>
        public string ActualDecelerationTime {
            get {
                // Same layout as ActualAccelerationTime, with the span reversed from the actual
                // speed down to 0.
                return GetActualDecelerationTime(currentItem).ToString("#,0.#") + " " + Properties.Resources.MillisecondUnit + " (" + GetActualSpeed(currentItem).ToString("#,0.#") + " to 0 " + BlockEditorManager.Instance.VelocityUnit + ")";
            }
        }

        /// <summary>
        /// 減速時間実値文言
        /// </summary>
        public string ActualDecelerationTimeError {
            get {
                return GetActualDecelerationTimeWarningString(currentItem);
            }
        }

        /// <summary>
        /// 実値Warnigか
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static bool GetWarning(BlockItem item) {
            // True when any of the three computed values is exactly zero. Both times are
            // multiplied by the speed, so a zero speed makes all three warnings appear.
            if ((GetActualSpeedWarningString(item) == string.Empty) &&
                (GetActualAccelerationTimeWarningString(item) == string.Empty) &&
                (GetActualDecelerationTimeWarningString(item) == string.Empty)) {
                return false;
            }
            return true;
        }
        /// <summary>
        /// パラメータ取得メソッド
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public static string GetParam1(BlockItem item) {
            // Arg7 is shown as a whole number with grouping separators, so 12000 becomes "12,000"
            // under a culture with comma grouping.
            return ((int)item.Block.Arg7).ToString("#,0") + " [" + Properties.Resources.CommandUnit + "]";
        }
        /// <summary>
        /// GetParam2 to GetParam4 give the same numbers as ActualSpeed, ActualAccelerationTime and
        /// ActualDecelerationTime for any item, but without the range text.
        /// </summary>
        public static string GetParam2(BlockItem item) {

            return GetActualSpeed(item).ToString("#,0.#") + " [" + BlockEditorManager.Instance.VelocityUnit + "]";
        }
        public static string GetParam3(BlockItem item) {
            return GetActualAccelerationTime(item).ToString("#,0.#") + " " + Properties.Resources.MillisecondUnit;
        }
        public static string GetParam4(BlockItem item) {
            return GetActualDecelerationTime(item).ToString("#,0.#") + " " + Properties.Resources.MillisecondUnit;
        }
        /// <summary>
        /// パラメータタイトル取得メソッド
        /// </summary>
        /// <returns></returns>
        public static string GetParamTitle1() {
            return Properties.Resources.Distance;
        }
        public static string GetParamTitle2() {
            return Properties.Resources.TargetSpeed;
        }
        public static string GetParamTitle3() {
            return Properties.Resources.AccelerationTime;
        }
        public static string GetParamTitle4() {
            return Properties.Resources.DecelerationTime;
        }
        /// <summary>
        /// BlockItem情報更新
        /// </summary>
        /// <param name="selected"></param>
        /// <remarks>
        /// 外部から操作が発生した場合は呼ばれる
        /// </remarks>
        public void UpdateBlockItem(BlockItem selected) {
            // Replacing the item and then raising every property lets bindings re-read all values
            // from the new block.
            currentItem = selected;
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// The actual values come from the parameter table as well as the block, so a change there
        /// re-raises every property.
        /// </summary>
        public override void ParameterChanged() {
            RaiseAllPropertyChanged();
        }

        /// <summary>
        /// Reads the raw speed from area 60 at the address given by Arg1, and a scale selector from
        /// area 60 at 0x40. Selector 1 divides the raw speed by 10, and any other selector keeps it
        /// unchanged. Example: raw 1500 with selector 1 gives 150.0, and with selector 0 gives
        /// 1500.0.
        /// </summary>
        private static double GetActualSpeed(BlockItem item) {
            int area = 60;
            int address = item.Block.Arg1;
            int value = BlockEditorManager.Instance.Params.GetParameterValue(area, address);
            int unit = BlockEditorManager.Instance.Params.GetParameterValue(60, 0x40);
            double megre = 1.0;
            switch (unit) {
                case 1:
                    megre = 1.0 / 10;
                    break;
                case 0:
                default:
                    megre = 1;
                    break;
            }
            return value * megre;
        }

        private static string GetActualSpeedWarningString(BlockItem item) {
            // Equals(0) compares the double with 0.0 exactly, so only a computed speed of exactly
            // zero yields the message.
            if (!GetActualSpeed(item).Equals(0)) {
                return string.Empty;
            }
            return Properties.Resources.MsgErrorZeroSetting;
        }

        /// <summary>
        /// Time = t × speed × p / 3000. Here t is read from area 60 at Arg2 + 16, and p is mapped
        /// from the value at area 60 address 56: 1→0.1, 5→0.5, 10→1, 100→10, 1000→100, anything
        /// else→1. Example: Arg2 = 3 reads address 19, and t = 300, speed 150.0 and selector 10
        /// give 300 × 150 × 1 / 3000 = 15.
        /// </summary>
        private static double GetActualAccelerationTime(BlockItem item) {
            int area = 60;
            int address = item.Block.Arg2 + 16;
            int t = BlockEditorManager.Instance.Params.GetParameterValue(area, address);
            double speed = GetActualSpeed(item);
            int gain = BlockEditorManager.Instance.Params.GetParameterValue(60, 56);
            int co = 3000;
            double p = 1.0;
            switch (gain) {
                case 1:
                    p = 0.1; break;
                case 5:
                    p = 0.5; break;
                case 10:
                    p = 1.0; break;
                case 100:
                    p = 10.0; break;
                case 1000:
                    p = 100.0; break;
                case 0:
                default:
                    p = 1.0; break;
            }
            // Multiplying by speed promotes t to double, so the product cannot overflow int and
            // the division keeps fractions.
            return t * speed * p / co;
        }
        private static string GetActualAccelerationTimeWarningString(BlockItem item) {
            // The result is zero exactly when t or the speed is zero, because p is never zero.
            if (!GetActualAccelerationTime(item).Equals(0)) {
                return string.Empty;
            }
            return Properties.Resources.MsgErrorZeroSetting;
        }

        /// <summary>
        /// Same formula as GetActualAccelerationTime, but t comes from Arg3 + 32 and the selector
        /// from address 57; for example, Arg3 = 2 reads address 34.
        /// </summary>
        private static double GetActualDecelerationTime(BlockItem item) {
            int area = 60;
            int address = item.Block.Arg3 + 32;  // 0x20
            int t = BlockEditorManager.Instance.Params.GetParameterValue(area, address);
            double speed = GetActualSpeed(item);
            int gain = BlockEditorManager.Instance.Params.GetParameterValue(60, 57);
            int co = 3000;
            double p = 1.0;
            switch (gain) {
                case 1:
                    p = 0.1; break;
                case 5:
                    p = 0.5; break;
                case 10:
                    p = 1.0; break;
                case 100:
                    p = 10.0; break;
                case 1000:
                    p = 100.0; break;
                case 0:
                default:
                    p = 1.0; break;
            }
            return t * speed * p / co;
        }
        private static string GetActualDecelerationTimeWarningString(BlockItem item) {
            if (!GetActualDecelerationTime(item).Equals(0)) {
                return string.Empty;
            }
            return Properties.Resources.MsgErrorZeroSetting;
        }
    }
}
