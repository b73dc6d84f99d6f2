/*
 * View model for a block whose only setting is the skip flag, StopThisBlock, which reads Arg5_H 0
 * as true and records the block with UndoManager before writing 0 or 1. The block list shows
 * nothing for this block, because all four parameter methods and all four title methods return
 * empty strings. UpdateBlockItem must set currentItem before StopThisBlock is read.
 */
namespace BlockEditor2.ViewModel.Pages
{
    public class BlockSetting62h : PageVMBase
    {
        #region BlockItem

        private BlockItem currentItem;
        #endregion
        #region 処理をとばす

        /// <summary>
        /// Any nonzero Arg5_H reads as false.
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
                // Runs before Arg5_H changes, the same order as in every setter of these pages.
                Model.UndoManager.Instance.Do(currentItem);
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

        #region 初期化処理

        public void UpdateBlockItem(BlockItem selected)
        {
            currentItem = selected;

            RaiseAllPropertyChanged();
        }

        #endregion

        #region ブロックリスト用パラメータ

        public static string GetParam1(BlockItem item)
        {
            return string.Empty;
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
            return string.Empty;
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

        #region 変更イベント
        /// <summary>
        /// Refreshes the binding when the item reports a change.
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
        }

        #endregion
    }
}
