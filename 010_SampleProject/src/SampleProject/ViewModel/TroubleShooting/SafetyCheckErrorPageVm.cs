/*
 * Shows the dialog's safety-check errors on one tab. It starts with an empty collection so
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
    public class SafetyCheckErrorPageVm : PageVmBase
    {
        #region Fields

        private TroubleShootingDialogVm currentVm;

        #endregion

        #region Constructors 

        public SafetyCheckErrorPageVm(TroubleShootingDialogVm currentVm)
        {
            this.currentVm = currentVm;
            SafetyCheckErrorInfos = new ObservableCollection<SafetyCheckErrorInfo>();
        }

        #endregion

        #region Properties 

        public ObservableCollection<SafetyCheckErrorInfo> SafetyCheckErrorInfos { set; get; }

        #endregion

        #region Public Methods

        public override void Shown()
        {
            // Null entries are dropped. Because the setter raises nothing, the next line tells the
            // view the collection was replaced.
            SafetyCheckErrorInfos = new ObservableCollection<SafetyCheckErrorInfo>(currentVm.TroubleShootingInfo.SafetyCheckErrorInfo.Where(w => w != null));
            OnPropertyChanged(() => SafetyCheckErrorInfos);
        }

        #endregion
    }

}
