/*
 * Edits a block that selects an analog input, alongside the shared skip flag and run type. Each
 * setter records the block with UndoManager, writes an Arg field and notifies both the item and
 * the bindings. UpdateBlockItem must set currentItem before any property is read. For the block
 * list it supplies one column, the display label of the chosen input, and leaves the other three
 * columns and all titles but the first blank.
 */
using BlockEditor2.Attributes;
using BlockEditor2.Model;
using BlockEditor2.Properties;
using System;
using System.Collections.Generic;
using System.Linq;

namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting61h : PageVMBase
    {
        #region BlockItem

        private BlockItem currentItem;
        #endregion

        #region 制御

        #region 処理をとばす

        /// <summary>
        /// True when Arg5_H is 0, and any nonzero value reads as false. The setter stores 0 or 1.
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
        /// Offers every RunTypes value, unlike the input list below.
        /// </summary>
        public List<RunTypes> RunTypeItems => Enum.GetValues(typeof(RunTypes)).Cast<RunTypes>().ToList();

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
                currentItem.ParameterChanged();
                OnPropertyChanged(() => RunType);
            }
        }
        #endregion

        #region アナログ入力

        /// <summary>
        /// Offers only AI1, yet AnalogInput still casts whatever byte Arg1 holds.
        /// </summary>
        public List<AnalogInputs> AnalogInputItems => new List<AnalogInputs>
        {
            AnalogInputs.AI1
        };

        public AnalogInputs AnalogInput
        {
            get
            {
                return (AnalogInputs)currentItem.Block.Arg1;
            }
            set
            {
                UndoManager.Instance.Do(currentItem);
                currentItem.Block.Arg1 = (byte)value;
                currentItem.ParameterChanged();
                OnPropertyChanged(() => AnalogInput);
            }
        }

        #endregion

        #endregion

        #region ブロックリスト用パラメータ

        /// <summary>
        /// Shows the enum's display-name label rather than its identifier, titled by
        /// GetParamTitle1.
        /// </summary>
        public static string GetParam1(BlockItem item)
        {
            return EnumDisplayNameAttribute.GetLabel((AnalogInputs)item.Block.Arg1);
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

        #endregion

        #region ブロックリスト用ラベル

        public static string GetParamTitle1()
        {
            return Resources.Input;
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
        #endregion

        #region 初期化処理

        /// <summary>
        /// Sets the item first and then refreshes every binding, since the getters dereference
        /// currentItem.
        /// </summary>
        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;

            RaiseAllPropertyChanged();
        }

        #endregion

        #region 変更イベント
        /// <summary>
        /// Re-raises every binding when the item reports a change.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }
        #endregion
    }
}
