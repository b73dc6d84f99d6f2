/*
 * Page view model for the safety drive recorder. It takes measurement signals and data kinds from
 * one SafetyWaveGraphItem and exposes two trigger selections and start/stop enable flags. It also
 * holds a history list built from a fixed in-memory table of sample rows. Each Shown call refills
 * the signals, replaces the data kinds, resets both triggers to the second data kind and rebuilds
 * the history list.
 */
using SolveRex.ViewModel;
using SampleProject.Model.SafetySettings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using SampleProject.ViewModel.Pages;
using SampleProject.Model.ParameterSettings;
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.Model.Device;

namespace SampleProject.ViewModel.SafetySettings
{
    public class SafetyDriveRecorderPageVm : PageVmBase
    {
        /// <summary>
        /// Created once in the constructor; the only source for the signal list, the data kinds and
        /// the default triggers.
        /// </summary>
        private readonly SafetyWaveGraphItem safetyWaveGraphItem;
        private string selectedTrigger1Target;
        private string selectedTrigger2Target;
        private bool isEnableStop;
        /// <summary>
        /// Start begins enabled and Stop disabled.
        /// </summary>
        private bool isEnableStart = true;

        /// <summary>
        /// Each tuple is (text passed as the history number, function name, interrupted flag),
        /// turned into a SafetyDriveRecorderHistoryInfo in order.
        /// </summary>
        private List<Tuple<string, string, bool>> sampleDataSourceHistory = new List<Tuple<string, string, bool>>()
        {
            Tuple.Create("2025/10/1 10:20", "SS1", false),
            //(履歴番号, "ファンクション名", 中断フラグ)
            Tuple.Create("2025/10/1 11:41", "SS1", true),
            Tuple.Create("2025/10/1 13:20", "SS2", false),
            Tuple.Create("2025/10/1 14:20", "SLS", false),
            Tuple.Create("2025/10/1 15:20", "SLS", false),
            Tuple.Create("2025/10/1 16:20", "SLS", false),
            Tuple.Create("2025/10/1 17:20", "SLS", false),
            Tuple.Create("2025/10/1 18:20", "SLS", false),
            Tuple.Create("2025/10/1 19:20", "SLS", false),
            Tuple.Create("2025/10/1 20:20", "SLS", false),
        };

        /// <summary>
        /// SafetyMeasurementSignals keeps its instance and is refilled in place; DataKinds is
        /// replaced on each Shown.
        /// </summary>
        public ObservableCollection<string> SafetyMeasurementSignals { get; private set; } = new ObservableCollection<string>();
        public ObservableCollection<string> DataKinds { get; private set; } = new ObservableCollection<string>();
        public List<SafetyDriveRecorderHistoryInfo> SampleDriveRecorderHistoryInfoList { get; set; } = new();

        public SafetyDriveRecorderPageVm()
        {
            this.safetyWaveGraphItem = new SafetyWaveGraphItem();

            StartMeasurementCommand = new DelegateCommand(ExecuteStartMeasurementCommand);
            StopMeasurementCommand = new DelegateCommand(ExecuteStopMeasurementCommand);
            MeasurementConditionSettingCommand = new DelegateCommand(ExecuteMeasurementConditionSettingCommand);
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

        public bool IsEnableOnline
        {
            // Constant true; no change notification is ever raised for it.
            get { return true; }
        }

        public bool IsEnableStart
        {
            get { return isEnableStart; }
            set
            {
                isEnableStart = value;
                OnPropertyChanged(() => IsEnableStart);
            }
        }

        public bool IsEnableStop
        {
            get { return isEnableStop; }
            set
            {
                isEnableStop = value;
                OnPropertyChanged(() => IsEnableStop);
            }
        }
        public DelegateCommand StartMeasurementCommand { get; set; }
        public DelegateCommand StopMeasurementCommand { get; set; }
        public DelegateCommand MeasurementConditionSettingCommand { get; set; }

        public override void Shown()
        {
            this.UpdateMeasurementSignals();

            // The collection is replaced and a change notification is raised for DataKinds.
            this.DataKinds = new ObservableCollection<string>(safetyWaveGraphItem.DataKinds);
            OnPropertyChanged(() => DataKinds);

            // Both triggers default to the second data kind, so DataKinds must have at least two
            // entries.
            this.SelectedTrigger1Target = safetyWaveGraphItem.DataKinds[1];
            this.SelectedTrigger2Target = safetyWaveGraphItem.DataKinds[1];

            CreateSampleDriveRecorderHistoryInfoList();
        }

        private void UpdateMeasurementSignals()
        {
            // Clearing and re-adding keeps the bound instance, and the collection raises its own
            // change events.
            this.SafetyMeasurementSignals.Clear();
            foreach (var signal in safetyWaveGraphItem.SafetyMeasurementSignals)
            {
                this.SafetyMeasurementSignals.Add(signal);
            }
        }

        private void ExecuteStartMeasurementCommand()
        {
        }

        private void ExecuteStopMeasurementCommand()
        {
        }

        private void ExecuteMeasurementConditionSettingCommand()
        {
        }

        private void CreateSampleDriveRecorderHistoryInfoList()
        {
            // Cleared first so repeated Shown calls do not append the sample rows again.
            SampleDriveRecorderHistoryInfoList.Clear();
            foreach (var history in sampleDataSourceHistory)
            {
                var HistoryNo = history.Item1;
                var functionName = history.Item2;
                var stopFlag = history.Item3;
                var safetyDriveRecorderHistoryInfo =
                    new SafetyDriveRecorderHistoryInfo(HistoryNo, functionName, stopFlag);

                SampleDriveRecorderHistoryInfoList.Add(safetyDriveRecorderHistoryInfo);
            }
            // A new List instance is assigned so views bound to this plain, non-observable list
            // get a different object when the notification is raised.
            SampleDriveRecorderHistoryInfoList = new List<SafetyDriveRecorderHistoryInfo>(SampleDriveRecorderHistoryInfoList);
            OnPropertyChanged(() => SampleDriveRecorderHistoryInfoList);
        }
    }
}
