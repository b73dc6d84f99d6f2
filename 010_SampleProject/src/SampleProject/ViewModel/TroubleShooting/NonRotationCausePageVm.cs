/*
 * Shows the dialog's non-rotation causes on one tab. It starts with an empty collection so
 * bindings have a list before the first Shown. Each Shown, on opening and on every polling tick,
 * rebuilds it from the dialog's TroubleShootingInfo.
 */
#region Using Directives

using SampleProject.Model.Device;
using SampleProject.Model.TroubleShooting;
using SampleProject.ViewModel.Pages;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;

#endregion

namespace SampleProject.ViewModel.TroubleShooting
{
    public class NonRotationCausePageVm : PageVmBase
    {
        #region Fields

        private TroubleShootingDialogVm currentVm;

        #endregion

        #region Constructors 

        public NonRotationCausePageVm(TroubleShootingDialogVm currentVm)
        {
            this.currentVm = currentVm;
            NoRotationCauseInfos = new ObservableCollection<NoRotationCauseInfo>();
        }

        #endregion

        #region Properties 

        public ObservableCollection<NoRotationCauseInfo> NoRotationCauseInfos { set; get; }

        #endregion

        #region Public Methods

        public override void Shown()
        {
            // Null entries are dropped. Because the setter raises nothing, the next line notifies
            // the view of the new collection.
            NoRotationCauseInfos = new ObservableCollection<NoRotationCauseInfo>(currentVm.TroubleShootingInfo.NoRotationCauseInfo.Where(w => w != null));
            OnPropertyChanged(() => NoRotationCauseInfos);
        }

        #endregion
    }

}
