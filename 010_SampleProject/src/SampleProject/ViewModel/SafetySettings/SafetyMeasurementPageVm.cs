/*
 * Page view model for safety measurement setup that fills its signal list and data kinds from one
 * SafetyWaveGraphItem in the constructor and sets both trigger targets to the second data kind.
 * There is no refresh later, so both lists stay as loaded for the object's lifetime.
 */
using System.Collections.ObjectModel;
using SampleProject.Model.SafetySettings;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.SafetySettings
{
    public class SafetyMeasurementPageVm: PageVmBase
    {
        private readonly SafetyWaveGraphItem safetyWaveGraphItem;
        private string selectedTrigger1Target;
        private string selectedTrigger2Target;

        public ObservableCollection<string> SafetyMeasurementSignals { get; private set; } = new ObservableCollection<string>();
        public ObservableCollection<string> DataKinds { get; private set; } = new ObservableCollection<string>();

        public SafetyMeasurementPageVm()
        {
            this.safetyWaveGraphItem = new SafetyWaveGraphItem();
            this.UpdateMeasurementSignals();

            // Assigned in the constructor before any binding, so no notification is raised for
            // DataKinds.
            this.DataKinds = new ObservableCollection<string>(safetyWaveGraphItem.DataKinds);

            // Index 1 means DataKinds must hold at least two entries; both triggers start on the
            // same one.
            this.SelectedTrigger1Target = safetyWaveGraphItem.DataKinds[1];
            this.SelectedTrigger2Target = safetyWaveGraphItem.DataKinds[1];
        }


        public string SelectedTrigger1Target
        {
            get { return selectedTrigger1Target; }
            set
            {
                selectedTrigger1Target = value;
                OnPropertyChanged(() => SelectedTrigger1Target);
            }
        }

        public string SelectedTrigger2Target
        {
            get { return selectedTrigger2Target; }
            set
            {
                selectedTrigger2Target = value;
                OnPropertyChanged(() => SelectedTrigger2Target);
            }
        }

        private void UpdateMeasurementSignals()
        {
            this.SafetyMeasurementSignals.Clear();
            foreach (var signal in safetyWaveGraphItem.SafetyMeasurementSignals)
            {
                this.SafetyMeasurementSignals.Add(signal);
            }
        }
    }
}
