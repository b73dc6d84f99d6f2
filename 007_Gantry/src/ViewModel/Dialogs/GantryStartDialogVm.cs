/*
 * View model for a dialog that pairs two devices as the Y1 and Y2 gantry axes, each on its own
 * A6Comm link. UpdateDevice runs first: on a worker thread it refreshes the shared Search device
 * list, sets Axis2 to PanatermDevice, rebuilds the Axis1 choices from the other devices and starts
 * a once-per-second monitoring loop. That loop reconnects dropped links and updates the enable
 * state of the two confirm commands. It takes reconnectionLock so it never overlaps
 * UpdateCommandExec. OK checks that firmware and parameters match and then opens the
 * function-select dialog; Close cancels monitoring and disconnects both links.
 */
using System;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using SolveRex.Dialogs;
using SolveRex;
using static SolveRex.MessageDialog;
using SolveRex.ViewModel;
using Gantry.Model;
using Gantry.Properties;
using Gantry.Utilities;
using Gantry.View.Dialogs;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using Minas6Tools.Drivers.Commands;
using System.Collections.ObjectModel;
using System.Linq;


namespace Gantry.ViewModel.Dialogs
{
    public class GantryStartDialogVm : ViewModelBase, IDisposable
    {

        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;

        public event EventHandler<EventArgs> CloseWindowEvent;

        private Device axis1;
        private Device axis2;
        private ConnectTypes connectType;
        /// <summary>
        /// Written by the monitoring loop on a worker thread and read by the confirm commands'
        /// CanExecute; both stay false until the loop has made one pass.
        /// </summary>
        private bool canY1ConfirmCommandExec = false;
        private bool canY2ConfirmCommandExec = false;
        /// <summary>
        /// Created in UpdateDevice; Close cancels it and waits on monitorDevicesAsync.
        /// </summary>
        private CancellationTokenSource deviceMonitoring;
        private Task monitorDevicesAsync;
        /// <summary>
        /// Serializes the manual refresh in UpdateCommandExec with the monitoring loop's reconnect,
        /// so the two never disconnect and reconnect the links at the same time.
        /// </summary>
        private readonly object reconnectionLock = new object();

        /// <summary>
        /// RefreshAxis1Options replaces this collection instead of editing it, so bindings pick up
        /// the new list through the Devices change notification.
        /// </summary>
        private ObservableCollection<Device> devices = new ObservableCollection<Device>();
        public ObservableCollection<Device> Devices
        {
            get
            {
                return devices;
            }
        }

        private bool isOnline = true;
        public bool IsOnline
        {
            get
            {
                return isOnline;
            }
            set
            {
                isOnline = value;
                OnPropertyChanged(() => IsOnline);
            }
        }


        /// <summary>
        /// comm1 serves Axis1 (Y1) and comm2 serves Axis2 (Y2).
        /// </summary>
        private A6Comm comm1 = new A6Comm();
        private A6Comm comm2 = new A6Comm();

        public Device Axis1
        {
            get
            {
                return axis1;
            }
            set
            {
                axis1 = value;
                // Changing Axis1 drops the old link and connects to the new device; the Axis2
                // setter does not reconnect, which RefreshAxis1Options and the monitoring loop
                // handle.
                comm1.DisConnect();
                ReConnectDevice(comm1, value);
                OnPropertyChanged(() => Axis1);
                OnPropertyChanged(() => Y1AxisGantryNotSupported);
                OnPropertyChanged(() => ModelMisMatch);
                Y1ConfirmCommand.RaiseCanExecuteChanged();
                OkCommand.RaiseCanExecuteChanged();
            }
        }
        public Device Axis2
        {
            get
            {
                return axis2;
            }
            set
            {
                axis2 = value;
                OnPropertyChanged(() => Axis2);
                OnPropertyChanged(() => Y2AxisGantryNotSupported);
                OnPropertyChanged(() => ModelMisMatch);
                Y2ConfirmCommand.RaiseCanExecuteChanged();
                OkCommand.RaiseCanExecuteChanged();
            }
        }

        public Device PanatermDevice { get; set; }

        public ConnectTypes ConnectType
        {
            get
            {
                return connectType;
            }
            set
            {
                connectType = value;
                OnPropertyChanged(() => ConnectType);
                OkCommand.RaiseCanExecuteChanged();
            }
        }

        /// <summary>
        /// Each flag is false while its axis or product is unknown, so no warning shows before a
        /// device is chosen.
        /// </summary>
        public bool Y1AxisGantryNotSupported => Axis1?.Product == null ? false : !Axis1.Product.GantrySupport;
        public bool Y2AxisGantryNotSupported => Axis2?.Product == null ? false : !Axis2.Product.GantrySupport;
        public bool ModelMisMatch => Axis1 == null || Axis2 == null ? false : Axis1.Model != Axis2.Model;

        public GantryFunctionSelectDialogVm GantryFunctionSelectDialogVm { get; private set; }

        public bool Ok { get; private set; }

        public DelegateCommand OkCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }
        public DelegateCommand UpdateCommand { get; private set; }
        public DelegateCommand Y1ConfirmCommand { get; private set; }
        public DelegateCommand Y2ConfirmCommand { get; private set; }

        public GantryStartDialog View { get; set; }

        public enum ConnectTypes
        {
            Online,
            File,
            Default
        }

        public GantryStartDialogVm()
        {
            OkCommand = new DelegateCommand(OkCommandExec, CanOkCommandExec);
            CancelCommand = new DelegateCommand(CancelCommandExec);
            UpdateCommand = new DelegateCommand(UpdateCommandExec);
            Y1ConfirmCommand = new DelegateCommand(Y1ConfirmCommandExec, () => canY1ConfirmCommandExec);
            Y2ConfirmCommand = new DelegateCommand(Y2ConfirmCommandExec, () => canY2ConfirmCommandExec);
            // Set through the property so OkCommand, created above, re-evaluates; it must come
            // after the commands are constructed.
            ConnectType = ConnectTypes.Online;
        }

        /// <summary>
        /// Handlers fill Args.Result synchronously; with no subscriber, whatever Result already
        /// holds is returned.
        /// </summary>
        public MessageBoxResult ShowMessageDialog(string message, MessageTypes type = MessageTypes.Informative)
        {
            ShowMessageArgs Args = new ShowMessageArgs()
            {
                Message = message,
                Type = type
            };
            ShowMessageDialogEvent?.Invoke(this, Args);
            return Args.Result;
        }

        public async void OkCommandExec()
        {
            // CanOkCommandExec guarantees both axes are non-null in Online mode. Any difference in
            // CPU1/CPU2 version or revision shows all eight values and stops.
            if (ConnectType == ConnectTypes.Online)
            {
                if (Axis1.CPU1Version != Axis2.CPU1Version || Axis1.CPU1Revision != Axis2.CPU1Revision
                    || Axis1.CPU2Version != Axis2.CPU2Version || Axis1.CPU2Revision != Axis2.CPU2Revision)
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorDefferentAmpVersion, Axis1.CPU1Version, Axis1.CPU1Revision, Axis1.CPU2Version, Axis1.CPU2Revision, Axis2.CPU1Version, Axis2.CPU1Revision, Axis2.CPU2Version, Axis2.CPU2Revision));
                    return;
                }
                // Compares objects and parameters over both live links; Failure shows the error
                // text, Interruption returns silently, and any other result continues.
                var (result, errorMessage) = await Operation.TakeDifferenceInObjectsAndParametersAsync(new A6Comm[] { comm1, comm2 }, this.View);
                switch (result)
                {
                    case DifferenceInObjectsAndParametersResult.Failure:
                        ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, errorMessage));
                        return;
                    case DifferenceInObjectsAndParametersResult.Interruption:
                        return;
                }
            }
            GantryFunctionSelectDialog d;
            // Offline modes open function selection without a device.
            if (ConnectType == ConnectTypes.Online)
            {
                d = new GantryFunctionSelectDialog(Axis1);
            }
            else
            {
                d = new GantryFunctionSelectDialog(null);
            }
            d.ShowDialog();

            // The dialog is modal, so its view model's Ok is final here; only an accepted
            // selection sets this dialog's Ok and asks the view to close.
            GantryFunctionSelectDialogVm = d.DataContext as GantryFunctionSelectDialogVm;
            if (!GantryFunctionSelectDialogVm.Ok)
            {
                return;
            }

            Ok = true;
            CloseWindowEvent?.Invoke(this, null);
        }

        /// <summary>
        /// Non-Online modes are always allowed; Online needs both axes present, gantry-capable and
        /// of the same model.
        /// </summary>
        public bool CanOkCommandExec()
        {
            if (ConnectType != ConnectTypes.Online)
            {
                return true;
            }

            if (Axis1 == null || Axis1.Product == null || !Axis1.Product.GantrySupport)
            {
                return false;
            }

            if (Axis2 == null || Axis2.Product == null || !Axis2.Product.GantrySupport)
            {
                return false;
            }

            if (Axis1.Model != Axis2.Model)
            {
                return false;
            }

            return true;
        }

        public void CancelCommandExec()
        {
            CloseWindowEvent?.Invoke(this, null);
        }

        public void UpdateCommandExec()
        {
            // Holding the lock keeps the monitoring loop from reconnecting midway; rebuilding the
            // Axis1 options after the rescan reconnects both links.
            lock (reconnectionLock)
            {
                comm1.DisConnect();
                comm2.DisConnect();
                Search.Instance.UpdateDevices();
                RefreshAxis1Options();
            }
        }

        public void Y1ConfirmCommandExec()
        {
            // Enabled only while the monitoring loop last saw comm1 connected in Online mode.
            Com7SegCtrl command = new Com7SegCtrl();
            comm1.SendCommand(command);
        }

        public void Y2ConfirmCommandExec()
        {
            // Same as Y1, over comm2.
            Com7SegCtrl command = new Com7SegCtrl();
            comm2.SendCommand(command);
        }

        public void Close()
        {
            // Skipped when PanatermDevice is null. Otherwise it waits up to 2000 ms, enough for
            // the loop's 1000 ms delay to end after cancellation, and then disconnects both links.
            if (PanatermDevice != null)
            {
                deviceMonitoring?.Cancel();
                Task.WaitAll(new Task[] { monitorDevicesAsync }, 2000);
                comm1.DisConnect();
                comm2.DisConnect();
                Task.Delay(100);
            }
        }

        void IDisposable.Dispose()
        {
            // Disposing only releases the token source; it does not stop monitoring or disconnect,
            // which Close does.
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public async void UpdateDevice()
        {
            // The splash stays up while the work runs off the UI thread and closes when the task
            // completes.
            SplashDialog splashDialog = new SplashDialog(View);
            splashDialog.Show(Resources.MsgInProgress);
            await Task.Run(() =>
            {
                // Search gets the gantry read-information before product configs load and devices
                // are rescanned.
                Search.Instance.PANATERMReadGantryInformation = GantryManager.Instance.PANATERMReadGantryInformation;
                Search.Instance.AddProductsConfig();
                Search.Instance.UpdateDevices();
                // The product comes from the model; the nickname comes from a rescanned entry with
                // the same model and serial, and is otherwise kept.
                PanatermDevice.Product = Search.Instance.GetProduct(PanatermDevice.Model);
                PanatermDevice.NickName = Search.Instance.Devices.FirstOrDefault(x => x.Model == PanatermDevice.Model && x.Serial == PanatermDevice.Serial)?.NickName ?? PanatermDevice.NickName;
                // Set on the UI thread because the setter raises binding and command
                // notifications. It must precede RefreshAxis1Options so PanatermDevice is excluded
                // from the Axis1 choices.
                _ = Application.Current.Dispatcher.Invoke(() => Axis2 = PanatermDevice);
                RefreshAxis1Options();

                // Monitoring starts only once both axes are assigned; the token source is kept so
                // Close can cancel it.
                deviceMonitoring = new CancellationTokenSource();
                Application.Current.Dispatcher.Invoke(() => monitorDevicesAsync = Task.Run(() => MonitorDevicesAsync(deviceMonitoring.Token)));
            });
            splashDialog.Close(0);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                deviceMonitoring?.Dispose();
                deviceMonitoring = null;
            }
        }

        private async Task MonitorDevicesAsync(CancellationToken token)
        {
            // Each pass: if either link is down, under the lock disconnect the one still up,
            // rescan, and reconnect both by model and serial. Then recompute the confirm flags,
            // notify the UI and wait 1 s.
            while (!token.IsCancellationRequested)
            {
                if (!comm1.IsConnected || !comm2.IsConnected)
                {
                    lock (reconnectionLock)
                    {
                        // monitoring中に切断された場合は切断して下さい。
                        if (comm1.IsConnected)
                        {
                            comm1.DisConnect();
                        }
                        if (comm2.IsConnected)
                        {
                            comm2.DisConnect();
                        }

                        Search.Instance.UpdateDevices();

                        _ = ReConnectDevice(comm1, axis1);
                        _ = ReConnectDevice(comm2, axis2);
                    }
                }
                canY1ConfirmCommandExec = CanConfirm(axis1) && axis1 != null && comm1.IsConnected;
                canY2ConfirmCommandExec = CanConfirm(axis2) && axis2 != null && comm2.IsConnected;

                // RaiseCanExecuteChanged goes through the dispatcher because this loop runs on a
                // pool thread.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    Y1ConfirmCommand.RaiseCanExecuteChanged();
                    Y2ConfirmCommand.RaiseCanExecuteChanged();
                });
                await Task.Delay(1000);
            }
        }

        private bool CanConfirm(Device device)
        {
            // Confirm needs Online connect mode, IsOnline true and a device.
            return IsOnline && ConnectType == ConnectTypes.Online && device != null;
        }

        /// <summary>
        /// Returns false for a null device, a device not found by model and serial in the latest
        /// scan, or a failed connect, for example a device unplugged after the scan.
        /// </summary>
        private bool ReConnectDevice(IComm comm, Device device)
        {
            if (device == null)
            {
                return false;
            }
            var newDevice = Search.Instance.Devices.FirstOrDefault(x => x.Model == device.Model && x.Serial == device.Serial);
            if (newDevice == null)
            {
                return false;
            }
            // Copies the USB number from the latest scan so the connect uses the port that scan
            // reported.
            device.UsbNo = newDevice.UsbNo;

            // An already connected link is left as is and counts as success.
            if (!comm.IsConnected && comm.Connect(device) != ConnectResults.Success)
            {
                return false;
            }
            return true;
        }

        private void RefreshAxis1Options()
        {
            Application.Current.Dispatcher.Invoke(() =>
            {
                // Drops only the entry matching Axis2 by both model and serial. With Axis2 = model
                // A, serial 1, entry A/1 is removed but A/2 and B/1 stay.
                devices = new ObservableCollection<Device>(Search.Instance.Devices.Where(x => x.Model != axis2?.Model || x.Serial != axis2?.Serial));
                OnPropertyChanged(() => Devices);
                // Goes through the Axis1 setter, which reconnects comm1; it becomes null if no
                // other device exists.
                Axis1 = devices.FirstOrDefault();
            });
            // Runs on the calling thread after the dispatcher work, making sure both links are up
            // for the current choices.
            _ = ReConnectDevice(comm1, axis1);
            _ = ReConnectDevice(comm2, axis2);
        }
    }
}
