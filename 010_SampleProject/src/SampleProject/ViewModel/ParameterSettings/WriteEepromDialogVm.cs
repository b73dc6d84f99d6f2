/*
 * View model for the EEPROM-write dialog that lists, for one or more servo amps, every setting
 * parameter whose value differs from its ROM value within the chosen scope, and on confirm writes
 * the parameters to ROM. The constructor builds the difference list at once. On confirm it warns
 * about offline amps, shows a splash and suspends connection polling for every amp. It then writes
 * all online amps in parallel with a write mode picked from Scope. Afterwards it either closes
 * with IsDialogOk set or shows the failing amps and rebuilds the difference list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using SampleProject.Types.Enums;
using System.Threading.Tasks;


namespace SampleProject.ViewModel.ParameterSettings
{
    public class WriteEepromDialogVm : DialogVmBase
    {
        private const int MinSplashTime = 500;
        private readonly List<ServoAmp> amps;
        /// <summary>
        /// Every scope accepts only parameters with FromBit == -1; EtherCAT also needs an
        /// ObjectCode longer than one character. A scope with no entry here makes
        /// CreateUpdatedDataList add nothing.
        /// </summary>
        private readonly Dictionary<ParameterWriteDialogVm.ParameterScope, Func<Parameter, bool>> parameterFilters =
            new()
            {
                [ParameterWriteDialogVm.ParameterScope.All] = x => x.FromBit == -1,
                [ParameterWriteDialogVm.ParameterScope.User] = x => x.ParameterType == ParameterType.USER && x.FromBit == -1,
                [ParameterWriteDialogVm.ParameterScope.System] = x => (x.ParameterType == ParameterType.SYSTEM || x.ParameterType == ParameterType.GENERIC) && x.FromBit == -1,
                [ParameterWriteDialogVm.ParameterScope.EtherCAT] = x => (x.ParameterType == ParameterType.USER || x.ParameterType == ParameterType.OBJECT) && x.FromBit == -1 && x.ObjectCode.Length > 1,
            };

        /// <summary>
        /// One entry per parameter whose setting value differs from its ROM value, across all amps;
        /// the same instance is cleared and refilled on each rebuild.
        /// </summary>
        public List<DifferenceParameter> DiffParamterList { get; set; } = new List<DifferenceParameter>();

        /// <summary>
        /// Single-amp form: wraps the amp in a one-element list and uses its DisplayName as the
        /// dialog's amp name.
        /// </summary>
        public WriteEepromDialogVm(ServoAmp amp, ParameterWriteDialogVm.ParameterScope scope) : this(new List<ServoAmp> { amp }, scope, amp.DisplayName) { }

        public WriteEepromDialogVm(List<ServoAmp> amps, ParameterWriteDialogVm.ParameterScope scope, string ampName)
        {
            this.amps = amps;
            Scope = scope;
            AmpName = ampName;

            ConfirmCommand = new DelegateCommand(ConfirmCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);

            // Scope must already be assigned here, because the filter used to build the difference
            // list is looked up by it.
            CreateUpdatedDataListForAllAmps();
        }

        public string Title => Resources.EepromWriting;
        public string AmpName { get; private set; }
        public ParameterWriteDialogVm.ParameterScope Scope { get; set; }

        public DelegateCommand ConfirmCommand { get; set; }
        public DelegateCommand CancelCommand { get; set; }
        public bool IsDialogOk { get; private set; }

        public async void ConfirmCommandExecute()
        {
            // The window active at click time is captured first so later message dialogs are owned
            // by it; it is null when no window is active.
            var window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);

            // Deferred query: IsOnline is read again on each Any, Select and Count below.
            var offlineAmps = amps.Where(x => !x.IsOnline);
            if (offlineAmps.Any())
            {
                var offlineAmpNames = string.Join("\n", offlineAmps.Select(x => x.DisplayName).ToList());
                // The joined text is empty only when the names themselves are, e.g. a single
                // offline amp with an empty DisplayName.
                if (offlineAmpNames == string.Empty)
                {
                    offlineAmpNames = Resources.NoNameSet;
                }
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Warning,
                    string.Format(Resources.MsgErrorWritePartDevice, offlineAmpNames), window);

                // If at least one amp is online the write goes ahead for those amps; if none are,
                // the dialog stays open and nothing is written.
                if(amps.Count() == offlineAmps.Count())
                {
                    return;
                }
            }
            ShowSplash(Resources.MsgWritingEeprom, null);

            // Polling is turned off for every amp in the list, offline ones included, and the
            // finally block turns it back on for the same set.
            amps.ForEach(amp => WelvarexManager.Instance.ChangeConnectionPolling(amp, false));

            // RomOnly stays in effect for any scope value that the switch does not list.
            WriteMode ampWriteMode = WriteMode.RomOnly;
            switch (Scope)
            {
                case ParameterWriteDialogVm.ParameterScope.All:
                    ampWriteMode = WriteMode.Maker_RomOnlyUserAndSystem;
                    break;
                case ParameterWriteDialogVm.ParameterScope.User:
                    ampWriteMode = WriteMode.Maker_RomOnlyUser;
                    break;
                case ParameterWriteDialogVm.ParameterScope.System:
                    ampWriteMode = WriteMode.Maker_RomOnlySystem;
                    break;
                case ParameterWriteDialogVm.ParameterScope.EtherCAT:
                    ampWriteMode = WriteMode.Maker_RomOnlyGeneral;
                    break;
            }

            var result = true;
            var ngNames = string.Empty;
            try
            {
                // Each online amp is written on its own thread-pool task, so they are written in
                // parallel. Each result is paired with its amp so failures can be named.
                var tasks = amps.Where(x => x.IsOnline).Select(amp => Task.Run(() => (amp, result: amp.WriteParameterToROMAll(ampWriteMode))));

                // If any write throws, the await rethrows it; the finally still closes the splash
                // and restores polling, and the result handling below is skipped.
                var resultArray = await Task.WhenAll(tasks);
                result = resultArray.All(x => x.result);
                if (!result)
                {
                    // Example: amps A, B, C with only B returning false gives ngNames "B".
                    ngNames = string.Join("\n", resultArray.Where(x => !x.result).Select(x => x.amp.DisplayName).ToList());
                }
            }
            finally
            {
                CloseSplash();
                amps.ForEach(amp => WelvarexManager.Instance.ChangeConnectionPolling(amp, true));
            }
            if (result)
            {
                // IsDialogOk is set before the close so the caller sees success after the window
                // closes.
                IsDialogOk = true;
                CancelCommandExecute();
            }
            else
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Warning,
                    string.Format(Resources.MsgErrorWriteEEPROM, ngNames), window);

                // On failure the dialog stays open and the list is rebuilt to show what still
                // differs from ROM.
                CreateUpdatedDataListForAllAmps();
            }
        }


        /// <summary>
        /// Used both for the Cancel button and to close the dialog after a successful write.
        /// </summary>
        public void CancelCommandExecute()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:閉じる");
            CloseDialogWindow(this);
        }

        private void CreateUpdatedDataList(ServoAmp amp)
        {
            if (!parameterFilters.TryGetValue(Scope, out var filter))
            {
                return;
            }
            // Only the first child of the amp is examined.
            var updatedParams = amp.Childs[0].SettingParameters.Where(filter).ToList();

            SetDiffParams(updatedParams, amp);
        }

        private void SetDiffParams(List<Parameter> targetList, ServoAmp amp)
        {
            foreach (var param in targetList)
            {
                // ROM values are matched by Id, taking the first match; a setting parameter with
                // no ROM counterpart is skipped.
                var romParam = amp.Childs[0].ROMParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                if (romParam != null)
                {
                    if (param.Value != romParam.Value)
                    {
                        DiffParamterList.Add(new DifferenceParameter(param, romParam, amp.DisplayName));
                    }
                }
            }
        }

        private void CreateUpdatedDataListForAllAmps()
        {
            // Cleared first so that a rebuild after a failed write does not duplicate entries.
            DiffParamterList.Clear();
            amps.ForEach(amp =>
            {
                CreateUpdatedDataList(amp);
            });

            // The list is changed in place, so the notification is raised by hand.
            OnPropertyChanged(() => DiffParamterList);
        }
    }
}
