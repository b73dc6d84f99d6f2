/*
 * Edits one selected block's pressure goal, pressure time choice and depressure time choice, along
 * with the skip flag and run type. Each setter records the block with UndoManager, writes an Arg
 * field, calls the item's ParameterChanged and raises notifications for the property and any text
 * derived from it. The pressure goal is shown through a cached field, so UpdateBlockItem must run
 * first: it sets currentItem and seeds that cache from Arg7. Static helpers turn the stored fields
 * into text for the block list, scaling them with values read from BlockEditorManager parameters.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting60h : PageVMBase
    {
        /// <summary>
        /// Used as the divisor when parameter (3, 39) reads 0, and as the fixed scale in both
        /// pressure-goal conversions below.
        /// </summary>
        static readonly int ADUnit = 27888;

        #region BlockItem
        /// <summary>
        /// Cache behind PressureGoal. UpdateBlockItem seeds it from Arg7 and the PressureGoal
        /// setter rewrites it, so the getter never reads Arg7 itself.
        /// </summary>
        private int pressureGoalInputValue = 0;

        /// <summary>
        /// Null until UpdateBlockItem runs, and every property getter dereferences it.
        /// </summary>
        private BlockItem currentItem;

        #endregion

        #region 制御

        #region 処理をとばす

        /// <summary>
        /// True when Arg5_H is 0, and any nonzero stored value reads as false. The setter writes 0
        /// for true and 1 for false.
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
                    currentItem.Block.Arg5_H = 0;
                }
                else
                {
                    currentItem.Block.Arg5_H = 1;
                }
                currentItem.ParameterChanged();
                OnPropertyChanged(() => StopThisBlock);
            }
        }
        #endregion

        #region 動作

        /// <summary>
        /// Offers only Async, though RunType still casts whatever byte Arg5_L holds.
        /// </summary>
        public List<RunTypes> RunTypeItems => new List<RunTypes> { RunTypes.Async };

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
                OnPropertyChanged(() => RunType);

                currentItem.ParameterChanged();
            }
        }

        #endregion

        #region 昇圧圧力

        public int PressureGoal
        {
            get
            {
                return PressureGoalInputValue;
            }
            set
            {
                // Returns before UndoManager is touched when Arg7 already holds the value, so
                // re-entering the same number records nothing and raises nothing.
                if ((int)currentItem.Block.Arg7 == value)
                {
                    return;
                }
                UndoManager.Instance.Do(currentItem);
                // The new value reaches the block here. The following step only refreshes the
                // cache that the getter reads.
                currentItem.Block.Arg7 = (uint)value;
                currentItem.ParameterChanged();

                // ビューモデルに保持する値を変更して変更が反映されるようにする
                PressureGoalInputValue = value;

                OnPropertyChanged(() => PressureGoal);
            }
        }

        public int PressureGoalInputValue
        {
            get
            {
                return pressureGoalInputValue;
            }
            set
            {
                // Writes only the cache, not Arg7. It also raises PressureGoal and
                // ActualPressureGoal because both read this field.
                pressureGoalInputValue = value;

                OnPropertyChanged(() => PressureGoalInputValue);
                OnPropertyChanged(() => PressureGoal);
                OnPropertyChanged(() => ActualPressureGoal);
            }
        }

        public string PressureGoalUint
        {
            get
            {
                return Resources.PressureGoalUnit;
            }
        }

        public string ActualPressureGoal
        {
            get
            {
                // The divisor comes from parameter (3, 39), with 0 replaced by ADUnit. Example
                // with 0 stored: adUnit becomes 27888 and PressureGoal 13944 gives Value 13944,
                // then 13944 * 10 / 27888 = 5, shown as "5" plus the volt unit. With adUnit 13944
                // and PressureGoal 1000, Value is 2000, and 2000 * 10 / 27888 rounds to 0.7172,
                // shown as "0.72".
                int adUnit = BlockEditorManager.Instance.Params.GetValue(3, 39);
                adUnit = adUnit == 0 ? ADUnit : adUnit;

                // Integer division truncates here, before the double arithmetic, so the shown text
                // changes only in whole steps of Value.
                long Value = (PressureGoal * ADUnit) / adUnit;

                return Math.Round(Value * 10.00 / (double)ADUnit, 4, MidpointRounding.AwayFromZero).ToString("#,0.##") + " " + Resources.VoltUnit;
            }
        }

        #endregion

        #region 昇圧時間

        /// <summary>
        /// Offers every PressureTimes value, and the chosen one is stored as a byte in Arg2.
        /// </summary>
        public List<PressureTimes> PressureTimeItems => Enum.GetValues(typeof(PressureTimes)).Cast<PressureTimes>().ToList();

        public PressureTimes PressureTime
        {
            get
            {
                return (PressureTimes)currentItem.Block.Arg2;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg2 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => PressureTime);
                // ActualPressureTime depends on Arg2, so it is raised together with the selection.
                OnPropertyChanged(() => ActualPressureTime);
            }
        }

        public string ActualPressureTime
        {
            get
            {
                return GetActualPressureTime(currentItem);
            }
        }

        #endregion

        #region 減圧時間

        /// <summary>
        /// Offers every DepressureTimes value, stored as a byte in Arg3.
        /// </summary>
        public List<DepressureTimes> DepressureTimeItems => Enum.GetValues(typeof(DepressureTimes)).Cast<DepressureTimes>().ToList();

        public DepressureTimes DepressureTime
        {
            get
            {
                return (DepressureTimes)currentItem.Block.Arg3;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg3 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => DepressureTime);
                OnPropertyChanged(() => ActualDepressureTime);
            }
        }

        public string ActualDepressureTime
        {
            get
            {
                return GetActualDepressureTime(currentItem);
            }
        }
        #endregion

        #endregion
        #region ブロックリスト用パラメータ

        /// <summary>
        /// Supplies the block-list cells for this block type. GetParamN pairs with GetParamTitleN,
        /// and the fourth column is blank in both. These read the given item's stored fields, not a
        /// view-model instance.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return GetActualPressureGoal(item);
        }

        public static string GetParam2(BlockItem item)
        {
            return GetActualPressureTime(item);
        }

        public static string GetParam3(BlockItem item)
        {
            return GetActualDepressureTime(item);
        }

        public static string GetParam4(BlockItem item)
        {
            return string.Empty;
        }

        #endregion

        #region ブロックリスト用ラベル

        public static string GetParamTitle1()
        {
            return Resources.PressureGoal;
        }
        public static string GetParamTitle2()
        {
            return Resources.PressureTimes;
        }
        public static string GetParamTitle3()
        {
            return Resources.DepressureTimes;
        }
        public static string GetParamTitle4()
        {
            return string.Empty;
        }
        #endregion

        #region 初期化処理

        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;

            // Sets the property rather than the field, so its three notifications fire before the
            // full refresh below.
            PressureGoalInputValue = (int)currentItem.Block.Arg7;

            RaiseAllPropertyChanged();
        }

        #endregion

        #region 変更イベント
        /// <summary>
        /// Any change the item reports re-raises every binding, including the derived text values.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        #endregion

        #region GetActualValue

        /// <summary>
        /// Same conversion as ActualPressureGoal, but it reads Arg7 from the given item instead of
        /// the cache, so the list always shows the stored value.
        /// </summary>
        private static string GetActualPressureGoal(BlockItem item)
        {
            int adUnit = BlockEditorManager.Instance.Params.GetValue(3, 39);
            adUnit = adUnit == 0 ? ADUnit : adUnit;

            int Value = ((int)item.Block.Arg7 * ADUnit) / adUnit;

            return Math.Round(Value * 10.00 / (double)ADUnit, 4, MidpointRounding.AwayFromZero).ToString("#,0.##") + " " + Resources.VoltUnit;
        }

        private static string GetActualPressureTime(BlockItem item)
        {
            // ノンゼロ人工肺加圧補正値[ms/v]
            int NzfoBlock = 60;
            // Picks the slot from the selection: Arg2 0 reads parameter (60, 16) and Arg2 2 reads
            // (60, 18).
            int NzfoParam = item.Block.Arg2 + 16;
            int PressureTime = BlockEditorManager.Instance.Params.GetParameterValue(NzfoBlock, NzfoParam);

            // 昇減圧補正位置
            int CorrectionBlockPos = 58;
            int CorrectionValue = BlockEditorManager.Instance.Params.GetParameterValue(60, CorrectionBlockPos);

            // Maps the stored correction setting to a multiplier equal to its value divided by 10.
            // A setting of 0 or 10, or any unlisted value, gives 1.
            double Correction = 1;
            switch (CorrectionValue)
            {
                case 1: Correction = 0.1; break;
                case 5: Correction = 0.5; break;
                case 10: Correction = 1; break;
                case 100: Correction = 10; break;
                case 1000: Correction = 100; break;
                case 0:
                default: Correction = 1; break;
            }

            // Example: a slot value of 250 with correction setting 1 gives 25, shown as "25" plus
            // Resources.MillisecondVoltUnit. Setting 5 would give "125".
            return (PressureTime * Correction).ToString("#,0.#") + " " + Resources.MillisecondVoltUnit;

        }
        private static string GetActualDepressureTime(BlockItem item)
        {
            // ノンゼロ人工肺減圧補正値[ms/v]
            int NzfoBlock = 60;
            // Depressure slots start at 32: Arg3 0 reads parameter (60, 32) and Arg3 3 reads (60,
            // 35).
            int NzfoParam = item.Block.Arg3 + 32;
            int DepressureTime = BlockEditorManager.Instance.Params.GetParameterValue(NzfoBlock, NzfoParam);

            // 昇減圧補正位置
            int CorrectionBlockPos = 59;
            // Reads correction position 59, separate from the pressure side's 58, and maps it the
            // same way below.
            int CorrectionValue = BlockEditorManager.Instance.Params.GetParameterValue(60, CorrectionBlockPos);

            double Correction = 1;
            switch (CorrectionValue)
            {
                case 1: Correction = 0.1; break;
                case 5: Correction = 0.5; break;
                case 10: Correction = 1; break;
                case 100: Correction = 10; break;
                case 1000: Correction = 100; break;
                case 0:
                default: Correction = 1; break;
            }

            return (DepressureTime * Correction).ToString("#,0.#") + " " + Resources.MillisecondVoltUnit;
        }

        #endregion

    }
}
