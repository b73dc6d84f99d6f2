/*
 * Backs a dialog for choosing which FFT measurements are drawn on a graph, using two lists:
 * measured data not yet shown, and graph targets. Double-clicking a measured item moves it to the
 * targets. Delete moves a target back. Selection is exclusive across the lists: setting either
 * clears the other. This keeps the delete command enabled only for a target. The focused or
 * selected item's measurement parameters are shown as text. Closing copies the targets into the
 * dialog's graph-visible list and sets DialogResult to true.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

using SolveRex.ViewModel;

using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;


namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class MeasurementFFTGraphSelectDialogVm : DialogVmBase
    {
        /// <summary>
        /// A filtered copy of the constructor argument, rewritten by SaveGraphTargetData on close.
        /// </summary>
        private List<FrequencyData> graphVisibleDatas;
        private FrequencyData selectedMeasuredData;
        private FrequencyData selectedGraphTargetData;

        #region ItemsSource property

        public ObservableCollection<FrequencyData> MeasuredDatas { get; } = new ObservableCollection<FrequencyData>();

        public ObservableCollection<string> MeasurementParameter
        {
            get;
            set;
        } = new ObservableCollection<string>();

        public ObservableCollection<FrequencyData> GraphTargetDatas { get; } = new ObservableCollection<FrequencyData>();
        #endregion

        #region Constructor

        public MeasurementFFTGraphSelectDialogVm(List<FrequencyData> graphVisibleDatas)
        {
            MeasuredDatasDoubleClickCommand = new DelegateCommand(ExecuteMeasuredDatasDoubleClickCommand);
            // Focus commands redisplay the focused list's selection. A selection cleared by
            // picking in the other list leaves the text empty.
            MeasuredDatasFocusCommand = new DelegateCommand(() => UpdateMeasurementInfoText(selectedMeasuredData));
            GraphTargetDatasFocusCommand = new DelegateCommand(() => UpdateMeasurementInfoText(selectedGraphTargetData));
            DeleteGraphItemCommand = new DelegateCommand(ExecuteDeleteGraphItemCommand, CanDeleteGraphItem);
            CloseCommand = new DelegateCommand(ExecuteCloseCommand);
            DeleteDoubleClickCommand = new DelegateCommand(ExecuteDeleteDoubleClickCommand);

            // Null entries and simulation data are dropped, so they appear in neither list.
            this.graphVisibleDatas = graphVisibleDatas.Where(x=> x != null && !(x.Type == Model.WaveGraphic.WaveGraphicData.DataType.Simulation)).ToList();
            UpdateMeasuredItemList();
        }

        #endregion

        #region Public Properties

        public string Title => Resources.GraphAdd;

        public bool DialogResult { get; private set; }

        public FrequencyData SelectedMeasuredData
        {
            get
            {
                return selectedMeasuredData;
            }
            set
            {
                selectedMeasuredData = value;
                // Clearing the other selection keeps at most one item selected across both lists.
                selectedGraphTargetData = null;
                this.OnPropertyChanged(() => SelectedMeasuredData);
                this.OnPropertyChanged(() => SelectedGraphTargetData);
                DeleteGraphItemCommand.RaiseCanExecuteChanged();

                UpdateMeasurementInfoText(value);
            }
        }

        public FrequencyData SelectedGraphTargetData
        {
            get
            {
                return selectedGraphTargetData;
            }
            set
            {
                selectedMeasuredData = null;
                selectedGraphTargetData = value;
                this.OnPropertyChanged(() => SelectedMeasuredData);
                this.OnPropertyChanged(() => SelectedGraphTargetData);
                DeleteGraphItemCommand.RaiseCanExecuteChanged();

                UpdateMeasurementInfoText(value);
            }
        }

        public DelegateCommand MeasuredDatasDoubleClickCommand { get; }

        public DelegateCommand DeleteDoubleClickCommand { get; private set; }

        public DelegateCommand MeasuredDatasFocusCommand { get; }

        public DelegateCommand GraphTargetDatasFocusCommand { get; }

        public DelegateCommand DeleteGraphItemCommand { get; }

        public DelegateCommand CloseCommand { get; }

        #endregion

        #region Private Methods

        /// <summary>
        /// Moves the item to the end of the targets and clears the selection.
        /// </summary>
        private void ExecuteMeasuredDatasDoubleClickCommand()
        {
            if (SelectedMeasuredData == null)
            {
                return;
            }

            GraphTargetDatas.Add(SelectedMeasuredData);
            MeasuredDatas.Remove(SelectedMeasuredData);
            SelectedMeasuredData = null;
        }

        private void ExecuteDeleteDoubleClickCommand()
        {
            ExecuteDeleteGraphItemCommand(null);
        }

        private void ExecuteDeleteGraphItemCommand(object obj)
        {
            if (SelectedGraphTargetData == null)
            {
                return;
            }

            // The item returns at the end of the measured list, not its former position.
            MeasuredDatas.Add(SelectedGraphTargetData);
            GraphTargetDatas.Remove(SelectedGraphTargetData);
            SelectedGraphTargetData = null;
            DeleteGraphItemCommand.RaiseCanExecuteChanged();
        }

        private bool CanDeleteGraphItem(object arg)
        {
            // Delete is enabled only while a graph target is selected.
            return SelectedGraphTargetData != null;
        }

        private void ExecuteCloseCommand(object obj)
        {
            // Targets are saved before closing so they reflect every move made in the dialog.
            SaveGraphTargetData();
            DialogResult = true;

            CloseDialogWindow(this);
        }

        private void UpdateMeasuredItemList()
        {
            MeasuredDatas.Clear();
            // Example: FFTDatas [A, B, C] with visible [B] gives measured [C, A] and targets [B].
            foreach (var item in PanatermManager.Instance.FFTDatas.Where(x => graphVisibleDatas != null && !graphVisibleDatas.Contains(x)).Reverse())
            {
                MeasuredDatas.Add(item);
            }

            GraphTargetDatas.Clear();
            foreach (var item in graphVisibleDatas)
            {
                GraphTargetDatas.Add(item);
            }

            SelectedMeasuredData = null;
            SelectedGraphTargetData = null;
        }

        private void UpdateMeasurementInfoText(FrequencyData data)
        {
            // Clearing first empties the display when data is null.
            MeasurementParameter.Clear();
            if (data == null)
            {
                return;
            }
            // The property is replaced by a new collection, so its change must be raised
            // explicitly for bindings to pick it up.
            this.MeasurementParameter = data.FrequencyParameter.GetMeasurementParameterStr(data);
            this.OnPropertyChanged(() => MeasurementParameter);
        }

        private void SaveGraphTargetData()
        {
            // Overwrites the list's contents in the order of GraphTargetDatas.
            graphVisibleDatas.Clear();
            foreach (var item in GraphTargetDatas)
            {
                graphVisibleDatas.Add(item);
            }
        }

        #endregion
    }
}
