/*
 * Presents one adjustment item to a torque detail view. Chart axis bounds come from its search
 * items: `PositionY2` for X and `Torque` for Y. The bounds are computed on each read, so replacing
 * the item raises change notices for the item and all four bounds.
 */
using SolveRex.ViewModel;
using System.Linq;

namespace Gantry.ViewModel.Dialogs
{
    public class TorqueDetailDialogVm : ViewModelBase
    {
        private AdjustmentItem adjustmentItem = new AdjustmentItem();

        /// <summary>
        /// When `SearchCount` is zero the bound is 0 and `Max` or `Min` is not called, since
        /// `Enumerable.Max` throws on an empty sequence.
        /// </summary>
        public int MaxAxisX => AdjustmentItem.SearchCount == 0 ? 0 : AdjustmentItem.SearchItems.Max(x => x.PositionY2);
        public int MinAxisX => AdjustmentItem.SearchCount == 0 ? 0 : AdjustmentItem.SearchItems.Min(x => x.PositionY2);
        public double MaxAxisY => AdjustmentItem.SearchCount == 0 ? 0d : AdjustmentItem.SearchItems.Max(x => x.Torque);
        public double MinAxisY => AdjustmentItem.SearchCount == 0 ? 0d : AdjustmentItem.SearchItems.Min(x => x.Torque);
        public AdjustmentItem AdjustmentItem
        {
            get => adjustmentItem;
            set
            {
                adjustmentItem = value;
                OnPropertyChanged(() => AdjustmentItem);
                OnPropertyChanged(() => MaxAxisX);
                OnPropertyChanged(() => MinAxisX);
                OnPropertyChanged(() => MaxAxisY);
                OnPropertyChanged(() => MinAxisY);
            }
        }
    }
}
