/*
 * Backs a dialog that lists the parameters whose settings differ from the values on online servo
 * amps and writes the ticked ones back. The constructor groups the online edit devices under an
 * All key and one key per amp in DriveModules. Devices holds the difference rows under the same
 * keys, and DeviceNames turns the selected index into a key, with index 0 standing for All.
 * Changing the device or the scope rebuilds the rows and re-points the grid through
 * UpdateDeviceDataGrid. A one-second poll, attached in Shown and detached in Closing, tracks the
 * EtherCAT state that decides whether OBJECT-type parameters may be written. Confirm either hands
 * off to an EEPROM-only dialog or writes the chosen amps in parallel, shows errors and follow-up
 * requests, and, if the user agrees, runs a Config reboot on each amp in turn before rebuilding
 * the rows.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;

namespace SampleProject.ViewModel.ParameterSettings
{
    public class ParameterWriteDialogVm : DialogVmBase
    {
        /// <summary>
        /// Filter for which parameters appear in the rows. All applies no type filter, User and
        /// System filter by parameter type and hide OBJECT entries, and EtherCAT keeps only
        /// EtherCAT objects.
        /// </summary>
        public enum ParameterScope
        {
            All = 0,
            User,
            System,
            EtherCAT
        }

        /// <summary>
        /// Pairs a caption with a scope for the scope list. The SelectedParameterScope setter
        /// compares only Value, so two items with the same scope count as the same choice.
        /// </summary>
        public struct ParameterScopeItem
        {
            public ParameterScopeItem(string name, ParameterScope scope)
            {
                Name = name;
                Value = scope;
            }
            public string Name { get; }
            public ParameterScope Value { get; }
        }

        /// <summary>
        /// deviceIndex picks the group shown first: 0 is All, and 1 onward are the online amps in
        /// EditDevices order. isObject starts the dialog on the EtherCAT scope instead of the first
        /// entry of the scope list.
        /// </summary>
        public ParameterWriteDialogVm(int deviceIndex = 0, bool isObject = false)
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ開始");
            ConfirmCommand = new DelegateCommand(ConfirmCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);

            IsMaker = WelvarexManager.Instance.IsMakerMode;

            // Maker mode offers all four scopes and starts on All. User mode offers only User and
            // EtherCAT and starts on User.
            WriteParamScopes = IsMaker ? makerModeParamClasses : userModeParamClasses;

            var ethercatIndex = WriteParamScopes.FirstOrDefault(x => x.Value == ParameterScope.EtherCAT);
            // The backing field is set directly so the setter's row rebuild does not run before
            // DriveModules and Devices are filled. Both scope lists contain EtherCAT, so the
            // lookup finds a real entry.
            selectedParameterScope = isObject ? ethercatIndex : WriteParamScopes[0];

            // Offline devices are left out of every group. All is added first, so it is the first
            // key. A second amp with the same display name, or one named like the All caption,
            // makes Add throw.
            DriveModules.Add(Properties.Resources.All, WelvarexManager.Instance.EditDevices.Where(x => x.IsOfflineMode == false).ToList());
            foreach (var amp in WelvarexManager.Instance.EditDevices.Where(x => x.IsOfflineMode == false))
            {
                var targets = new List<ServoAmp>() { amp };
                DriveModules.Add(amp.DisplayName, targets);
            }
            // Devices gets the same keys in the same order, which keeps DeviceNames positions
            // aligned with the DriveModules keys.
            CreateDeviceList();

            // The index field starts at -1, so assigning any index here passes the setter's change
            // check and fills the grid. With no online devices nothing is selected.
            if (DeviceNames.Count > 0)
            {
                SelectedSettingDeviceIndex = deviceIndex;
            }
        }

        /// <summary>
        /// Rows bound to the grid. UpdateDeviceDataGrid points this at one of the lists held in
        /// Devices rather than a copy, so ticking a row sets IsSelected in that list.
        /// </summary>
        public List<DifferenceParameter> DifferenceParameters { get; set; } = new List<DifferenceParameter>();
        /// <summary>
        /// Difference rows keyed like DriveModules; its keys define DeviceNames.
        /// </summary>
        public Dictionary<string, List<DifferenceParameter>> Devices{ get; set; } = new Dictionary<string, List<DifferenceParameter>>();
#pragma warning disable CA1002
        /// <summary>
        /// Maps each group caption to the amps it covers: the All caption to every online edit
        /// device, and each amp's display name to a one-element list.
        /// </summary>
        public Dictionary<string, List<ServoAmp>> DriveModules { get; set; } = new Dictionary<string, List<ServoAmp>>();
#pragma warning restore CA1002
        public string Title { get { return Properties.Resources.TitleParameterWriteDialog; } }
        public bool IsMaker { get; set; }
        public ICommand ConfirmCommand { get; set; }
        public ICommand CancelCommand { get; set; }
        /// <summary>
        /// Mode passed to each amp write. RomOnly sends Confirm to the EEPROM-only dialog instead.
        /// </summary>
        public WriteMode WriteMode
        {
            get { return writeMode; }
            set
            {
                writeMode = value;
                OnPropertyChanged(() => WriteMode);
            }
        }

        /// <summary>
        /// Tells the view whether the shown group has any difference rows.
        /// </summary>
        public bool IsExitWriteParameter { get; set; }
        public bool IsAbortWriteParameter { get; set; }
        /// <summary>
        /// Rebuilt from Devices on every read, so an index is a position in the key order. With
        /// amps A and B the names are All, A, B, and index 2 means B.
        /// </summary>
        public List<string> DeviceNames
        {
            get { return Devices.Keys.ToList(); }
        }
        public List<ParameterScopeItem> WriteParamScopes { get; set; }

        private readonly List<ParameterScopeItem> userModeParamClasses = new List<ParameterScopeItem>
        {
            new ParameterScopeItem(Properties.Resources.WriteModeUserParameter, ParameterScope.User),
            new ParameterScopeItem(Properties.Resources.WriteModeEtherCat, ParameterScope.EtherCAT),
        };

        private readonly List<ParameterScopeItem> makerModeParamClasses = new List<ParameterScopeItem>
        {
            new ParameterScopeItem(Properties.Resources.All, ParameterScope.All),
            new ParameterScopeItem(Properties.Resources.WriteModeUserParameter, ParameterScope.User),
            new ParameterScopeItem(Properties.Resources.WriteModeSystemParameter, ParameterScope.System),
            new ParameterScopeItem(Properties.Resources.WriteModeEtherCat, ParameterScope.EtherCAT),
        };

        /// <summary>
        /// Shortest time in milliseconds that a splash stays up for a write or a Config reboot.
        /// </summary>
        private const int MinSplashTime = 500;
        private WriteMode writeMode;
        private int selectedSettingDeviceIndex = -1;
        private ParameterScopeItem selectedParameterScope;
        /// <summary>
        /// True while OBJECT-type parameters may be written to the shown group.
        /// UpdateCanWritePr32to55 recomputes it from the EtherCAT state.
        /// </summary>
        private bool canWritePr32to55 = true;
        /// <summary>
        /// Window that was active when Confirm was pressed. Its data context opens the EEPROM-only
        /// dialog.
        /// </summary>
        private Window swindow;
        private bool isSelectedSettingDeviceUsbBP = false;
        private bool isEnableConfirm = true;

        /// <summary>
        /// Setting this to true forces RAM-and-ROM mode. The setter raises no change notice for
        /// itself, so the device index setter raises it once the value is set.
        /// </summary>
        public bool IsSelectedSettingDeviceUsbBP
        {
            get => isSelectedSettingDeviceUsbBP;
            set
            {
                isSelectedSettingDeviceUsbBP = value;
                if (isSelectedSettingDeviceUsbBP)
                {
                    WriteMode = WriteMode.RamAndRom;
                }
            }
        }
        public int SelectedSettingDeviceIndex
        {
            get { return selectedSettingDeviceIndex; }
            set
            {
                // Only a real change rebuilds rows; assigning the current value does nothing.
                if (selectedSettingDeviceIndex != value)
                {
                    selectedSettingDeviceIndex = value;
                    OnPropertyChanged(nameof(SelectedSettingDeviceIndex));

                    if (SelectedSettingDeviceIndex > 0)
                    {
                        // A per-amp group holds a single amp, so its rows are rebuilt once and the
                        // flag reflects whether that amp is online over USB BP.
                        foreach (var amp in DriveModules[DeviceNames[SelectedSettingDeviceIndex]])
                        {
                            UpdateParameterList(amp);
                            IsSelectedSettingDeviceUsbBP = amp.IsOnline && amp.IsUsbBP;
                        }
                    }
                    else if (SelectedSettingDeviceIndex == 0)
                    {
                        // For All, every online amp is rebuilt together, and the flag is set if
                        // any of them is online over USB BP.
                        UpdateAllAmpParameterList(DriveModules[Properties.Resources.All]);
                        var targets = DriveModules[DeviceNames[SelectedSettingDeviceIndex]];
                        IsSelectedSettingDeviceUsbBP = targets.Any(x => x.IsOnline && x.IsUsbBP);
                    }
                    OnPropertyChanged(nameof(IsSelectedSettingDeviceUsbBP));
                }
            }
        }

        public ParameterScopeItem SelectedParameterScope
        {
            get { return selectedParameterScope; }
            set
            {
                // The comparison ignores the caption. A new scope also notifies
                // HasEtherCATParameters because that property derives from it, and then the
                // current group's rows are rebuilt.
                if (selectedParameterScope.Value != value.Value)
                {
                    selectedParameterScope = value;
                    OnPropertyChanged(() => SelectedParameterScope);
                    OnPropertyChanged(() => HasEtherCATParameters);

                    UpdateParameterList();
                }
            }
        }

        /// <summary>
        /// True for the All and EtherCAT scopes, the two scopes in which EtherCAT objects can
        /// appear in the rows.
        /// </summary>
        public bool HasEtherCATParameters
        {
            get
            {
                if (SelectedParameterScope.Value == ParameterScope.All)
                {
                    return true;
                }
                return SelectedParameterScope.Value == ParameterScope.EtherCAT;
            }
        }

        public bool CanWritePr32to55
        {
            get => canWritePr32to55;
            set
            {
                canWritePr32to55 = value;
                OnPropertyChanged(() => CanWritePr32to55);
            }
        }

        /// <summary>
        /// In maker mode this keeps its last value, because UpdateDeviceDataGrid sets it only in
        /// user mode.
        /// </summary>
        public bool IsEnableConfirm
        {
            get { return isEnableConfirm; }
            set
            {
                isEnableConfirm = value;
                OnPropertyChanged(() => IsEnableConfirm);
            }
        }
        public override void Shown()
        {
            // Removing the handler before adding it keeps a single subscription if the dialog is
            // shown more than once.
            PollingManager.Instance.Event_Every1sec -= GetEtherCatStatePoling;
            PollingManager.Instance.Event_Every1sec += GetEtherCatStatePoling;
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ終了");
            // Detaches the poll so it stops touching this view model once the dialog closes.
            PollingManager.Instance.Event_Every1sec -= GetEtherCatStatePoling;
            return false;
        }

        /// <summary>
        /// Runs as an async void UI command, so its exceptions are not returned to a caller.
        /// RomOnly mode writes nothing here and opens a separate dialog for the selected group and
        /// scope.
        /// </summary>
        public async void ConfirmCommandExecute()
        {
            swindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
            if (WriteMode == WriteMode.RomOnly)
            {
                DialogWindowVm dvm = swindow.DataContext as DialogWindowVm;
                if (dvm != null)
                {
                    // 「EEPROMのみに書き込み」コマンド
                    WriteEepromDialogVm wevm = new WriteEepromDialogVm(DriveModules[DeviceNames[SelectedSettingDeviceIndex]].ToList(), SelectedParameterScope.Value, DeviceNames[SelectedSettingDeviceIndex]);
                    dvm.ShowDialogWindow(wevm);
                }
                return;
            }

            // Stops after an error message when no row is ticked. Otherwise it yields the amps of
            // the selected group that own ticked rows.
            var retData = CheckTargetAmps();
            if (retData.Item1 == false)
            {
                return;
            }

            var targetAmps = retData.Item2;

            // Processing of splash and writing parameters
            ShowSplash(Properties.Resources.MsgParameterWriting, null);

            // 差分パラメータを書き込み
            var result = await GetParameterDiffsAsync(targetAmps);
            CloseSplash();

            // An amp's result is null when its write needed no follow-up, and the display steps
            // skip nulls. Errors are shown first, then the servo-off, power-cycle and EEPROM
            // requests.
            DisplayError(result);
            DisplayRequest(result);
            // Asks once about all amps that can take a Config command now. Null means none qualify
            // or the user declined.
            var execurevconfig = GetExecuteConfig(result);
            if (execurevconfig != null && execurevconfig.Count() > 0)
            {
                // Reboots run one after another, each behind its own splash, unlike the writes,
                // which run in parallel.
                foreach (var item in execurevconfig)
                {
                    await RunReboot(item.Amp);
                }
            }
            // Rows are rebuilt afterwards so parameters that now match the device drop out.
            UpdateParameterList();
        }

        /// <summary>
        /// Used both by the Cancel button and by a write that fails with ErrWriteEEPROM.
        /// </summary>
        public void CancelCommandExecute()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:閉じる");
            CloseDialogWindow.Invoke(this);
        }

        /// <summary>
        /// Rebuilds the rows for one amp in the current scope. The modified parameters are filtered
        /// by type, then one row is made per child motor and parameter, skipping non-EtherCAT
        /// entries in the EtherCAT scope and OBJECT entries in the User or System scope.
        /// </summary>
        public void UpdateParameterList(ServoAmp target)
        {
            var diffParameters = new List<DifferenceParameter>();
            bool isDisplayParameterChanged = false;
            // The changed flag returned through ref is not read here.
            var modifiedParams = target.GetModifiedParameters(ref isDisplayParameterChanged);

            // ユーザーのdiffparamのみを取得
            if (SelectedParameterScope.Value == ParameterScope.User)
            {
                modifiedParams = modifiedParams
                    .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.USER).ToList();
            }
            else if (SelectedParameterScope.Value == ParameterScope.System)
            {
                // System scope also keeps GENERIC parameters here.
                modifiedParams = modifiedParams
                    .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.SYSTEM ||
                                Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.GENERIC).ToList();
            }

            // An amp with two children and three modified parameters yields up to six rows, each
            // tagged with the amp's display name.
            foreach (var motor in target.Childs)
            {
                foreach (var param in modifiedParams)
                {
                    var id = param.no;
                    var displayParam = motor.DisplayParameters.Find(a => a.Id == id);
                    var settingParam = motor.SettingParameters.Find(a => a.Id == id);
                    // EtherCATの場合 EtherCATオブジェクトのみ
                    if (SelectedParameterScope.Value == ParameterScope.EtherCAT)
                    {
                        if (!displayParam.IsEtherCATObject)
                        {
                            continue;
                        }
                    }
                    // ユーザーパラメータ表示時 OBJECTは見えない
                    else if (SelectedParameterScope.Value == ParameterScope.System
                          || SelectedParameterScope.Value == ParameterScope.User)
                    {
                        if (displayParam.ParameterType == ParameterType.OBJECT)
                        {
                            continue;
                        }
                    }
                    var diffParam = new DifferenceParameter(displayParam, settingParam, target.DisplayName);
                    diffParameters.Add(diffParam);
                }
            }

            // The new list is stored under every group that contains the target, including All.
            // After this call, All holds only this amp's rows until it is rebuilt.
            foreach (var pair in DriveModules)
            {
                var name = pair.Key;
                var amps = pair.Value;
                foreach (var amp in amps)
                {
                    if (amp == target)
                    {
                        Devices[name] = diffParameters;
                        break;
                    }
                }
            }

            // Re-points the grid at the current group's list and refreshes the flags derived from
            // it.
            UpdateDeviceDataGrid(SelectedSettingDeviceIndex);
        }

        /// <summary>
        /// Rebuilds the rows of every amp in targets into one list under the All key, using the
        /// same type and visibility filters as the single-amp rebuild.
        /// </summary>
        public void UpdateAllAmpParameterList(List<ServoAmp> targets)
        {
            // The old list is detached, not cleared, before a new list replaces it. Any holder of
            // the old reference, such as the grid's DifferenceParameters, keeps its rows.
            Devices[Properties.Resources.All] = new List<DifferenceParameter>();

            var diffParameters = new List<DifferenceParameter>();
            foreach (var amp in targets)
            {
                bool isDisplayParameterChanged = false;
                var modifiedParams = amp.GetModifiedParameters(ref isDisplayParameterChanged);
                // ユーザーのDIFFパラメータのみを取得
                if (SelectedParameterScope.Value == ParameterScope.User)
                {
                    modifiedParams = modifiedParams
                        .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.USER).ToList();

                }
                else if (SelectedParameterScope.Value == ParameterScope.System)
                {
                    modifiedParams = modifiedParams
                        .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.SYSTEM ||
                                    Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.GENERIC).ToList();
                }

                foreach (var motor in amp.Childs)
                {
                    foreach (var param in modifiedParams)
                    {
                        var id = param.no;
                        var displayParam = motor.DisplayParameters.Find(a => a.Id == id);
                        var settingParam = motor.SettingParameters.Find(a => a.Id == id);
                        // EtherCATの場合 EtherCATオブジェクトのみ
                        if (SelectedParameterScope.Value == ParameterScope.EtherCAT)
                        {
                            if (!displayParam.IsEtherCATObject)
                            {
                                continue;
                            }
                        }
                        // ユーザーパラメータ表示時 OBJECTは見えない
                        else if (SelectedParameterScope.Value == ParameterScope.System
                              || SelectedParameterScope.Value == ParameterScope.User)
                        {
                            if (displayParam.ParameterType == ParameterType.OBJECT)
                            {
                                continue;
                            }
                        }
                        var diffParam = new DifferenceParameter(displayParam, settingParam, amp.DisplayName);
                        diffParameters.Add(diffParam);
                    }
                }
            }
            // Only the All key is replaced; the per-amp group lists are left as they were.
            Devices[Properties.Resources.All] = diffParameters;

            UpdateDeviceDataGrid(SelectedSettingDeviceIndex);
        }

        /// <summary>
        /// Shows one error dialog for each failure kind that occurred, each listing the affected
        /// amp names. Failure kinds with no amps show nothing.
        /// </summary>
        private void DisplayError(FuncResult[] results)
        {
            // エラーパラメータメッセージ
            DisplayResultMessage(results.Where(x => x != null && x.Result == ParameterWriteResult.ErrWriteEEPROM_All),
                Properties.Resources.MsgErrorWriteEepromAllPlural, true);
            DisplayResultMessage(results.Where(x => x != null && x.Result == ParameterWriteResult.ErrWriteEEPROM),
                Properties.Resources.MsgErrorWriteEepromOnlyPlural, true);
            DisplayResultMessage(results.Where(x => x != null && x.Result == ParameterWriteResult.ErrWriteRAM),
                Properties.Resources.MsgErrorWiterRamPartPlural, true);
            DisplayResultMessage(results.Where(x => x != null && x.Result == ParameterWriteResult.ErrWriteRAM_All),
                Properties.Resources.MsgErrorWritePartDevice, true);
            DisplayResultMessage(results.Where(x => x != null && x.Result == ParameterWriteResult.ErrWriteRAM_And_EEPROM),
                Properties.Resources.MsgErrorWiterRamAndEepromPartPlural, true);
        }
        private void DisplayRequest(FuncResult[] results)
        {
            // A result asking for a reset gets the power-cycle message when IsEeprom is false and
            // the EEPROM-write message when it is true. IsConf results blocked by a running servo
            // get the servo-off message.
            DisplayResultMessage(results.Where(x => x != null && x.IsConf == true && x.IsReset == false && x.IsServoOff == true),
                Properties.Resources.MsgNeedConfigCommandAndServoOffPlural);
            DisplayResultMessage(results.Where(x => x != null && x.IsReset == true && x.IsEeprom == false),
                Properties.Resources.MsgNeedReintroductionPowerSupplyPlural);
            DisplayResultMessage(results.Where(x => x != null && x.IsReset == true && x.IsEeprom == true),
                Properties.Resources.MsgNeedWriteEepromPlural);
        }

        /// <summary>
        /// Picks the results that may take a Config command now, meaning those without a reset
        /// request, and asks the user once with all their names.
        /// </summary>
        private IEnumerable<FuncResult> GetExecuteConfig(FuncResult[] results)
        {
            var target = results.Where(x => x != null && x.IsReset == false && x.IsConfigExecution == true);
            if (target.Any())
            {
                // ドライブ1, ドライブ2,
                var ampname = string.Join(Environment.NewLine, target.Select(x => x.Amp.DisplayName).ToList());
                if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, string.Format(Properties.Resources.MsgNeedConfigCommandPlural, ampname),
                        Application.Current.MainWindow) == MessageBoxResult.Yes)
                {
                    return target;
                }
            }
            return null;

        }
        /// <summary>
        /// Starts one write per amp and awaits them together, so the results come back in amp
        /// order. If all writes finish in 120 ms, a 380 ms delay follows; at 600 ms there is no
        /// delay.
        /// </summary>
        private async Task<FuncResult[]> GetParameterDiffsAsync(IEnumerable<ServoAmp> amps)
        {
            var nowDt = DateTime.Now;
            var result = await Task.WhenAll(
                    amps.Select((amp) => WriteParameterDiffCommandExecute(amp)).ToArray());
            var interDt = DateTime.Now - nowDt;
            if (interDt.TotalMilliseconds < MinSplashTime)
            {
                await Task.Delay(MinSplashTime - (int)interDt.TotalMilliseconds);
            }
            return result;
        }
        /// <summary>
        /// 結果メッセージを表示
        /// </summary>
        /// <param name="results"></param>
        /// <param name="message"></param>
        /// <param name="iserr"></param>
        private void DisplayResultMessage(IEnumerable<FuncResult> results, string message, bool iserr = false)
        {
            // message must hold a {0} slot, which receives the amp names one per line. Error
            // messages get the error title and the first default button; the others use the
            // dialog's defaults.
            if (results.Any())
            {
                var targetnames = string.Join(Environment.NewLine, results.Select(x => x.Amp.DisplayName).ToList());
                if (iserr)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(message, targetnames),
                        Application.Current.MainWindow, MessageDialog.DefaultButton.First, Properties.Resources.TitleError);
                }
                else
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(message, targetnames), Application.Current.MainWindow);
                }
            }
        }

        /// <summary>
        /// Becomes true as soon as one amp in the group may take OBJECT writes, either because it
        /// is not EtherCAT-type or because it is EtherCAT in Init. It is false only if every amp is
        /// EtherCAT outside Init or in an unknown state. With amps in OtherThanInit and then Init,
        /// it goes false, then true, and stops. An empty group leaves the value unchanged.
        /// </summary>
        private void UpdateCanWritePr32to55()
        {
            foreach (var amp in DriveModules[DeviceNames[SelectedSettingDeviceIndex]])
            {
                if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(amp.ProductNo))
                {
                    CanWritePr32to55 = GetEtherCatState(amp) == EtherCatState.Init;
                }
                else
                {
                    CanWritePr32to55 = true;
                }
                if (CanWritePr32to55)
                {
                    break;
                }
            }
        }

        /// <summary>
        /// サーボアンプの状態を取得
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void GetEtherCatStatePoling(object sender, EventArgs e)
        {
            // Runs every second while the dialog is shown. The guard skips ticks when the index is
            // out of range or its key is missing.
            bool oldvalue = CanWritePr32to55;
            if (SelectedSettingDeviceIndex < 0 || DeviceNames.Count - 1 < SelectedSettingDeviceIndex
                || DriveModules.ContainsKey(DeviceNames[SelectedSettingDeviceIndex]) == false)
            {
                return;
            }
            UpdateCanWritePr32to55();
            // Only a change in the flag rebuilds the All rows. That replaces the All list and
            // re-points the grid at whichever group is selected.
            if (oldvalue != CanWritePr32to55)
            {
                UpdateAllAmpParameterList(DriveModules[Properties.Resources.All]);
            }
        }

        /// <summary>
        /// Sets the field rather than the property so no rebuild runs, then publishes the index and
        /// the list to the view.
        /// </summary>
        private void UpdateDeviceDataGrid(int deviceIndex)
        {
            selectedSettingDeviceIndex = deviceIndex;
            DifferenceParameters = Devices[DeviceNames[deviceIndex]];
            OnPropertyChanged(nameof(SelectedSettingDeviceIndex));
            OnPropertyChanged(() => DifferenceParameters);
            UpdateCanWritePr32to55();
            // IsExitWriteParameter is true when the group has at least one row.
            if (Devices[DeviceNames[SelectedSettingDeviceIndex]].Count == 0)
            {
                IsExitWriteParameter = false;
            }
            else
            {
                IsExitWriteParameter = true;
            }
            OnPropertyChanged(() => IsExitWriteParameter);

            // In user mode with the EtherCAT scope, Confirm is enabled only if the group holds at
            // least one EtherCAT-type amp. Every other scope enables it.
            if (!IsMaker)
            {
                if (SelectedParameterScope.Value == ParameterScope.EtherCAT)
                {
                    IsEnableConfirm = false;
                    foreach (var amp in DriveModules[DeviceNames[deviceIndex]])
                    {
                        if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(amp.ProductNo))
                        {
                            IsEnableConfirm = true;
                            break;
                        }
                    }
                }
                else
                {
                    IsEnableConfirm = true;
                }
            }
        }

        /// <summary>
        /// Fills Devices from scratch for every group in DriveModules, in the same key order and
        /// with the current scope.
        /// </summary>
        private void CreateDeviceList()
        {
            Devices.Clear();
            foreach (var pair in DriveModules)
            {
                var name = pair.Key;
                var amps = pair.Value;
                var diffParameters = new List<DifferenceParameter>();
                // Shared by the amps of a group and passed by ref; its value is not read here.
                bool isDisplayParameterChanged = false;

                foreach (var amp in amps)
                {
                    var modifiedParams = amp.GetModifiedParameters(ref isDisplayParameterChanged);
                    // ユーザーのdiffparamのみを取得
                    if (SelectedParameterScope.Value == ParameterScope.User)
                    {
                        modifiedParams = modifiedParams
                                .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.USER).ToList();
                    }
                    else if (SelectedParameterScope.Value == ParameterScope.System)
                    {
                        // In this build, the System scope keeps only SYSTEM-typed parameters.
                        modifiedParams = modifiedParams
                            .Where(p => Parameter.GetParameterType(Parameter.GetAnssrotment(p.no)) == ParameterType.SYSTEM).ToList();
                    }

                    foreach (var motor in amp.Childs)
                    {
                        foreach (var param in modifiedParams)
                        {
                            var id = param.no;
                            var displayParam = motor.DisplayParameters.Find(a => a.Id == id);
                            var settingParam = motor.SettingParameters.Find(a => a.Id == id);
                            // EtherCATの場合 EtherCATオブジェクトのみ
                            if (SelectedParameterScope.Value == ParameterScope.EtherCAT)
                            {
                                if (!displayParam.IsEtherCATObject)
                                {
                                    continue;
                                }
                            }
                            // ユーザーパラメータ表示時 OBJECTは見えない
                            else if (SelectedParameterScope.Value == ParameterScope.System
                                  || SelectedParameterScope.Value == ParameterScope.User)
                            {
                                if (displayParam.ParameterType == ParameterType.OBJECT)
                                {
                                    continue;
                                }
                            }
                            var diffParam = new DifferenceParameter(displayParam, settingParam, amp.DisplayName);
                            diffParameters.Add(diffParam);
                        }
                    }
                }

                // Add is used because Devices was just cleared and each key occurs once in
                // DriveModules.
                Devices.Add(name, diffParameters);
            }
        }


        /// <summary>
        /// Writes the ticked rows of one amp and reports the outcome. It returns null when the
        /// write succeeded and no Config or reset follow-up applies.
        /// </summary>
        private async Task<FuncResult> WriteParameterDiffCommandExecute(ServoAmp targetAmp)
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:書き込み開始");
            // Reads the list of the selected group, the one the grid shows, so the boxes ticked
            // there are the ones written, also after the poll has rebuilt "All".
            var differenceParameters = Devices[DeviceNames[SelectedSettingDeviceIndex]].Where(x => x.AmpDisplayName.Equals(targetAmp.DisplayName) && x.IsSelected == true).ToList();
            // 1つもパラメータがなければ即終わる
            if (differenceParameters.Count() <= 0)
            {
                // An amp with no ticked rows gets an Ok result with no flags set, which every
                // display filter passes over.
                return new FuncResult(targetAmp, ParameterWriteResult.Ok);
            }
            bool isIncludedConfig = false;
            bool isIncludedReset = false;
            // Checks whether any ticked parameter needs a Config command or a reset to take
            // effect; the loops stop once both have been found.
            foreach (var motor in targetAmp.Childs)
            {
                foreach (var diff in differenceParameters)
                {
                    var param = motor.DisplayParameters.Where(x=> x.Id == diff.Id).FirstOrDefault();
                    if (param != null)
                    {
                        if (param.RebootAttribute == RebootAttribute.Config)
                        {
                            isIncludedConfig = true;
                        }
                        if (param.RebootAttribute == RebootAttribute.Reset)
                        {
                            isIncludedReset = true;
                        }
                        if (isIncludedConfig & isIncludedReset)
                        {
                            break;
                        }
                    }
                }
                if (isIncludedConfig & isIncludedReset)
                {
                    break;
                }
            }

            // One slot per child, each starting as Ok. The write below fills only the first slot,
            // so the others stay Ok.
            ParameterWriteResult[] writeResults = new ParameterWriteResult[targetAmp.Childs.Count];
            for (int i = 0; i < writeResults.Length; i++)
            {
                writeResults[i] = ParameterWriteResult.Ok;
            }

            // Connection polling for this amp is paused during the write and resumed in finally,
            // including when the write throws.
            WelvarexManager.Instance.ChangeConnectionPolling(targetAmp, false);
            try
            {
                //ストレージパラメータの書き込み
                await Task.Run(() =>
                {
                    int index = 0;
                    bool CanWritePr3255 = false;
                    // On an EtherCAT-type amp, OBJECT-type parameters are written only in the Init
                    // state; other parameters that are found are included either way. Amps that
                    // are not EtherCAT-type take all of them.
                    if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(targetAmp.ProductNo))
                    {
                        CanWritePr3255 = GetEtherCatState(targetAmp) == EtherCatState.Init;
                    }
                    else
                    {
                        CanWritePr3255 = true;
                    }
                    // A disconnected amp writes nothing and is reported as a full RAM failure.
                    if (targetAmp.ConnectionState != ConnectionStatus.Connected)
                    {
                        writeResults[index] = ParameterWriteResult.ErrWriteRAM_All;
                        index++;
                    }
                    else
                    {
                        List<Parameter> displayParameters = new List<Parameter>();
                        foreach (var diffparam in differenceParameters)
                        {
                            // Parameters are looked up on the first child only. An amp with no
                            // children would throw here, and the catch below logs the exception and
                            // reports the write as failed.
                            var displayParam = targetAmp.Childs[0].DisplayParameters.Where(p => p.Id == diffparam.Id).FirstOrDefault();
                            if (displayParam != null)
                            {
                                if (CanWritePr3255 || displayParam.ParameterType != ParameterType.OBJECT)
                                {
                                    displayParameters.Add(displayParam);
                                }
                            }
                        }
                        // The whole list goes out in a single call using the dialog's write mode.
                        writeResults[index] = targetAmp.WriteParameters(displayParameters, WriteMode);
                        index++;
                    }
                });
            }
            catch (Exception e)
            {
                P7Log.Print(P7LogTypes.Exception, e.Message);
                return new FuncResult(targetAmp, ParameterWriteResult.ErrWriteRAM_All);
            }
            finally
            {
                WelvarexManager.Instance.ChangeConnectionPolling(targetAmp, true);
            }

            // Severity order: EEPROM_All, EEPROM and RAM_All return at once without Config or
            // reset flags. RAM and RAM_And_EEPROM results go on to collect the follow-up flags
            // below.
            FuncResult returnresult = null;
            if (writeResults.Any(x => x == ParameterWriteResult.ErrWriteEEPROM_All))
            {
                return new FuncResult(targetAmp, ParameterWriteResult.ErrWriteEEPROM_All);
            }
            else if (writeResults.Any(x => x == ParameterWriteResult.ErrWriteEEPROM))
            {
                // This failure also closes the dialog before its result reaches the display steps.
                CancelCommandExecute();
                return new FuncResult(targetAmp, ParameterWriteResult.ErrWriteEEPROM);
            }
            else if (writeResults.Any(x => x == ParameterWriteResult.ErrWriteRAM_All))
            {
                return new FuncResult(targetAmp, ParameterWriteResult.ErrWriteRAM_All);
            }
            else if (writeResults.Any(x => x == ParameterWriteResult.ErrWriteRAM))
            {
                returnresult = new FuncResult(targetAmp, ParameterWriteResult.ErrWriteRAM);
            }
            else if (writeResults.Any(x => x == ParameterWriteResult.ErrWriteRAM_And_EEPROM))
            {
                returnresult = new FuncResult(targetAmp, ParameterWriteResult.ErrWriteRAM_And_EEPROM);
            }
            // Configを含むパラメータが含まれている場合
            if (isIncludedConfig && !targetAmp.IsUsbBP)
            {
                // Applies only to amps that are not USB BP. If no child can update by Config, a
                // reset is requested; if the servo is on, internally or externally, servo off is
                // requested; otherwise a Config command may run.
                bool isUpdatesettings = false;
                foreach (var motor in targetAmp.Childs)
                {
                    // Becomes true if any child can apply the new values through Config.
                    isUpdatesettings |= motor.CanUpdateParameterByConfig();
                }
                if (returnresult == null)
                {
                    returnresult = new FuncResult(targetAmp, ParameterWriteResult.Ok);
                }
                returnresult.IsConf = true;
                // Configコマンドで反映できない場合はSoftreset要求
                if (!isUpdatesettings)
                {
                    returnresult.IsReset = true;
                }
                // A6 ServoのONが継続中はなにもしない warning
                // Configコマンド実行
                else if (targetAmp.IsServoOn || targetAmp.GetExternalServoOnState())
                {
                    returnresult.IsServoOff = true;
                }
                else
                {
                    returnresult.IsConfigExecution = true;
                }
            }
            // Resetを含むパラメータが含まれている場合
            if (isIncludedReset)
            {
                // A reset parameter sets IsReset even when a Config flag is already set, which
                // keeps this result out of GetExecuteConfig.
                if (returnresult == null)
                {
                    returnresult = new FuncResult(targetAmp, ParameterWriteResult.Ok);
                }
                returnresult.IsReset = true;
                // In RAM-only mode the values are not in EEPROM, so an EEPROM write is requested.
                // Otherwise the values reached EEPROM and a power cycle is requested.
                returnresult.IsEeprom = (WriteMode == WriteMode.RamOnly);
            }

            return returnresult;
        }

        /// <summary>
        /// Maps the raw state byte to Init or not, and the byte that counts as Init differs between
        /// A6 amps and the others. A failed read gives Unknown, which the callers treat as not
        /// Init.
        /// </summary>
        private EtherCatState GetEtherCatState(ServoAmp amp)
        {
            if (amp.GetEtherCatState(out byte state))
            {
                if (amp.IsA6)
                {
                    return state == 2 ? EtherCatState.Init : EtherCatState.OtherThanInit;
                }
                else
                {
                    return state == 1 ? EtherCatState.Init : EtherCatState.OtherThanInit;
                }
            }
            else
            {
                return EtherCatState.Unknown;
            }
        }

        /// <summary>
        /// Runs a Config-mode reboot through the amp's first child behind a splash, with polling
        /// paused, and returns true on success. The status is captured in the worker and used for
        /// the error message.
        /// </summary>
        private async Task<bool> RunReboot(ServoAmp targetAmp)
        {
            bool isErr;
            P7Log.Print(P7LogTypes.Normal, @"パラメータ画面:Configコマンド処理開始");

            ShowSplash(Properties.Resources.MsgRunningConfigCommand, null);
            WelvarexManager.Instance.ChangeConnectionPolling(targetAmp, false);

            //再起動
            RebootErrorType retStatus = RebootErrorType.Success;
            isErr = await Task.Run(() =>
            {
                var nowdt = DateTime.Now;
                var result = true;
                // mode:Configで接続している
                if (targetAmp.Reboot(targetAmp.Childs[0], out retStatus, A6Command.RebootMode.Config) == false)
                {
                    result = false;
                    P7Log.Print(P7LogTypes.Abnormal, @"パラメータ画面:Configコマンド処理エラー:" + targetAmp.NickName);
                }
                var intval = DateTime.Now - nowdt;
                // Pads short reboots to MinSplashTime. Thread.Sleep blocks only the pool thread,
                // not the UI.
                if (intval.TotalMilliseconds < MinSplashTime)
                {
                    Thread.Sleep(MinSplashTime - (int)intval.TotalMilliseconds);
                }
                // Returns true on failure, so isErr can be read directly.
                return !result;
            });

            WelvarexManager.Instance.ChangeConnectionPolling(targetAmp, true);
            CloseSplash();
            if (isErr == true)
            {
                // This local shadows the field and takes the window that is active after the
                // reboot.
                var swindow = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
                string ampname = targetAmp.DisplayName;
                ShowConfigOrSoftResetErrorMessageForSingleAmp(retStatus, new List<string> { ampname }, swindow);

            }
            P7Log.Print(P7LogTypes.Normal, @"パラメータ画面:Configコマンド処理終了");

            return !isErr;
        }

        /// <summary>
        /// ターゲットのアンプを特定する
        /// 一つもパラメータが選択されてない場合はfalse
        /// </summary>
        /// <returns></returns>
        private Tuple<bool, List<ServoAmp>> CheckTargetAmps()
        {
            var targetAmps = new List<ServoAmp>();
            var currentWindow = Application.Current.MainWindow;
            // The selection is read from the list of the selected group, as in the write step. The
            // amp names only choose which amps are written.
            var diffparams = (from x in Devices[DeviceNames[SelectedSettingDeviceIndex]]
                              where x.IsSelected == true
                              select x).ToList();
            // With no ticked row, an error is shown and false is returned with an empty list, so
            // Confirm writes nothing.
            if (diffparams.Count == 0)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Properties.Resources.MsgErrNotSelectedWriteTargetParameter,
                                currentWindow);
                return new Tuple<bool, List<ServoAmp>>(false, targetAmps);
            }
            else
            {
                // チェックのあるパラメータのアンプ名
                var ampname = diffparams.Select(x => x.AmpDisplayName).Distinct().ToList();
                // Rows ticked for amps A and B in the All group select both amps; in a per-amp
                // group only that one amp can match.
                targetAmps.AddRange(DriveModules[DeviceNames[SelectedSettingDeviceIndex]].Where(x => ampname.Contains(x.DisplayName)).ToList());
            }
            return new Tuple<bool, List<ServoAmp>>(true, targetAmps);
        }

        /// <summary>
        /// pageUpdateに連動して差分表形式の更新処理
        /// </summary>
        private void UpdateParameterList()
        {
            // Index 0 rebuilds All; any other index rebuilds the single amp of that group.
            if (SelectedSettingDeviceIndex == 0)
            {
                // すべてのリストを更新したい
                UpdateAllAmpParameterList(DriveModules[Properties.Resources.All]);
            }
            else
            {
                var targetAmp = DriveModules[DeviceNames[SelectedSettingDeviceIndex]].FirstOrDefault();
                UpdateParameterList(targetAmp);
            }
        }


        /// <summary>
        /// Outcome of one amp's write, together with the follow-up it needs.
        /// </summary>
        public class FuncResult
        {
            public FuncResult(ServoAmp amp, ParameterWriteResult res, bool isconfexe = false)
            {
                Amp = amp;
                Result = res;
                IsConfigExecution = isconfexe;
            }
            public ServoAmp Amp { get; set; }
            public ParameterWriteResult Result { get; set; }

            /// <summary>
            /// Set when Config-attribute parameters were written to an amp that is not USB BP.
            /// </summary>
            public bool IsConf { get; set; }
            /// <summary>
            /// Set when Config could apply the values but the servo is on.
            /// </summary>
            public bool IsServoOff { get; set; }
            /// <summary>
            /// Set when a reset or power cycle is needed, either for reset parameters or because
            /// Config cannot apply the values.
            /// </summary>
            public bool IsReset { get; set; }

            /// <summary>
            /// Set when a Config command may run now; GetExecuteConfig offers only such results
            /// that have no IsReset.
            /// </summary>
            public bool IsConfigExecution { get; set; }
            /// <summary>
            /// Set alongside IsReset from reset parameters; true when the write mode was RAM-only.
            /// </summary>
            public bool IsEeprom { get; set; }
        }
    }
}
