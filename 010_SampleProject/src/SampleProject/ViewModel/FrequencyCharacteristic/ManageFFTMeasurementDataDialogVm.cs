/*
 * Backs a dialog that lists FFT measurement data, newest-source-last first, and lets the user
 * delete one unprotected entry or all unprotected entries. The list is rebuilt from the manager's
 * FFTAmpDatas on showing and after every deletion. Deletion removes items from each edit device's
 * FrequencyDataList. Delete buttons are enabled by index-range and IsProtected checks recomputed
 * after each rebuild.
 */
using System.Collections.ObjectModel;
using System.Linq;

using SolveRex.ViewModel;

using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class ManageFFTMeasurementDataDialogVm : DialogVmBase
    {
        public ObservableCollection<FrequencyData> MeasurementDataList
        {
            get;
        } = new ObservableCollection<FrequencyData>();

        public ManageFFTMeasurementDataDialogVm()
        {
            DeleteCommand = new DelegateCommand(ExecuteDeleteCommand);
            DeleteAllCommand = new DelegateCommand(ExecuteDeleteAllCommand);
            OkCommand = new DelegateCommand(ExecuteOkCommand);
        }

        public string Title => Resources.TitleManageMeasurementData;

        #region Command

        public DelegateCommand DeleteCommand { get; set; }

        public DelegateCommand DeleteAllCommand { get; set; }

        public DelegateCommand OkCommand { get; set; }

        #endregion

        #region Management of selected items

        public int SelectedMeasurementDataIndex
        {
            get
            {
                return selectedMeasurementDataIndex;
            }
            set
            {
                // Unchanged values return early with no notifications. For this reason the list
                // rebuild raises the delete-enable properties itself.
                if (value == selectedMeasurementDataIndex)
                {
                    return;
                }

                selectedMeasurementDataIndex = value;
                this.OnPropertyChanged(() => SelectedMeasurementDataIndex);
                this.OnPropertyChanged(() => SelectedMeasurementData);
                this.OnPropertyChanged(() => IsEnableDelete);
                this.OnPropertyChanged(() => IsEnableAllDelete);
            }
        }

        /// <summary>
        /// The range check covers a stale index after the list shrinks: with index 2 and an emptied
        /// list, Count is 0 so delete is disabled.
        /// </summary>
        public bool IsEnableDelete => SelectedMeasurementDataIndex >= 0 && SelectedMeasurementDataIndex < MeasurementDataList.Count && !MeasurementDataList[SelectedMeasurementDataIndex].IsProtected;

        /// <summary>
        /// False for an empty list or one holding only protected entries.
        /// </summary>
        public bool IsEnableAllDelete => MeasurementDataList.Any(x => !x.IsProtected);

        public FrequencyData SelectedMeasurementData
        {
            get
            {
                if (SelectedMeasurementDataIndex >= 0 && SelectedMeasurementDataIndex < MeasurementDataList.Count)
                {
                    return MeasurementDataList[SelectedMeasurementDataIndex];
                }

                return null;
            }
        }

        #endregion

        #region Public Method

        public override void Shown()
        {
            CreateDataList();
            if (MeasurementDataList.Count > 0)
            {
                SelectedMeasurementDataIndex = 0;
            }
        }

        public void UpdateEnableDelete()
        {
            this.OnPropertyChanged(() => IsEnableDelete);
            this.OnPropertyChanged(() => IsEnableAllDelete);
        }

        #endregion

        #region private method

        private void CreateDataList()
        {
            MeasurementDataList.Clear();
            // Reversed, so the source's last item becomes row 0; ToList snapshots it before the
            // collection is filled.
            foreach (var item in PanatermManager.Instance.FFTAmpDatas.Reverse().ToList())
            {
                MeasurementDataList.Add(item);
            }

            if (MeasurementDataList.Count > 0)
            {
                SelectedMeasurementDataIndex = 0;
            }

            // Raised explicitly because the index may already be 0, in which case the setter above
            // returned without notifying.
            this.OnPropertyChanged(() => IsEnableDelete);
            this.OnPropertyChanged(() => IsEnableAllDelete);
        }

        private void ExecuteDeleteCommand(object obj)
        {
            var deleteData = SelectedMeasurementData;
            // Null when nothing valid is selected; protected entries are never removed even if the
            // button were invoked.
            if (deleteData == null || deleteData.IsProtected)
            {
                return;
            }

            foreach (var eachEditDevice in PanatermManager.Instance.EditDevices)
            {
                // Removed from every edit device's list, since the same entry may be held by more
                // than one.
                eachEditDevice.FrequencyDataList.Remove(SelectedMeasurementData);
            }

            CreateDataList();
        }

        private void ExecuteDeleteAllCommand(object obj)
        {
            foreach (var eachEditDevice in PanatermManager.Instance.EditDevices)
            {
                // Protected entries survive in each device's list.
                eachEditDevice.FrequencyDataList.RemoveAll(f => !f.IsProtected);
            }

            CreateDataList();
        }

        private void ExecuteOkCommand(object obj)
        {
            // OK only closes; deletions have already been applied to the device lists.
            CloseDialogWindow.Invoke(this);
        }

        #endregion

        private int selectedMeasurementDataIndex;
    }
}
