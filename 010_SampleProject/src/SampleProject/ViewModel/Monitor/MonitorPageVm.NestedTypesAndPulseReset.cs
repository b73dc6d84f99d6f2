/*
 * Supplies the monitor page's helpers for grid rows, per-device visibility, digital timing charts,
 * pulse offsets and per-device temporary data files. Grid rows are built from pin headers and
 * skipped when an equal header already exists. Pulse reset pushes the page's offset mode into
 * every pulse item, real and replay, and then, when no measurement runs, re-evaluates offsets at
 * the slider's sample time before the grids are redrawn. Each temporary file is opened by one
 * writer and one reader on the same path, each guarded by its own lock, so writing and reading can
 * proceed on different threads.
 */
using System;
using System.Linq;
using System.Windows.Controls;
using System.Windows;
using System.Collections.ObjectModel;
using System.IO;
using System.Threading;
using System.Windows.Media;

using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using OxyPlot.Annotations;

using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.Common;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.Model;
using SampleProject.Model.Monitor;
using SampleProject.ViewModel.Dialogs;

using System.Windows.Controls.Primitives;
using SampleProject.Model.Common;

namespace SampleProject.ViewModel.Monitor
{
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        private void CreateGridHeader(ObservableCollection<MonitorDataGridRowItem> dataGridRowItemList, MonitorPinInfo header)
        {
            // Rows are matched on Id, Name and Unit together, so a header that differs only in
            // unit gets its own row, and calling again with an identical header adds nothing.
            if (dataGridRowItemList.Any(x => x.RowTypeData.Id == header.Id && x.RowTypeData.Name == header.Name && x.RowTypeData.Unit == header.Unit) == false)
            {
                var newRow = new MonitorDataGridRowItem
                {
                    RowTypeData = new MonitorItem(header)
                    {
                        ProductNo = SelectedAmp.ProductNo
                    },
                };

                // With no label type selected, rows fall back to showing signal names.
                if (SelectedSignalLabelType != null)
                {
                    newRow.RowTypeData.UseSignalNickName = this.SelectedSignalLabelType.Type;
                }
                else
                {
                    newRow.RowTypeData.UseSignalNickName = SignalLabelType.Name;
                }

                // Analog input and physical X3/X4 signals are labelled with the raw Name; every
                // other type uses DisplayName.
                if (header.Type == MonitorItemType.AnalogInput ||
                    header.Type == MonitorItemType.PhysicalInputSignalX4 ||
                    header.Type == MonitorItemType.PhysicalOutputSignalX4 ||
                    header.Type == MonitorItemType.PhysicalInputSignalX3 ||
                    header.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    newRow.ItemDisplayName = newRow.RowTypeData.Name;
                }
                else
                {
                    newRow.ItemDisplayName = newRow.RowTypeData.DisplayName;
                }

                dataGridRowItemList.Add(newRow);
            }
        }

        private void ForceOutputDialogClosed()
        {
            // Only drops the page's reference to the dialog's view model.
            forceOutputDialogVm = null;
        }

        public class SignalLabelTypeItem : CommonComboxItem
        {
            public SignalLabelType Type { get; set; }
        }

        public class DigitalGraphItem : ViewModelBase
        {
            /// <summary>
            /// The constructor shares the caller's collection rather than copying it. The chart's x
            /// axis runs from 0 to xMax and cannot be panned below 0, and zoom is off on both axes.
            /// </summary>
            public DigitalGraphItem(ObservableCollection<MonitorItem> digitalItems, MonitorItem monitorItem, int xMax)
            {
                DigitalGraphItems = digitalItems;
                // Going through the setter raises ItemChanged, but nothing can be subscribed yet
                // while the constructor runs.
                SelectedMonitorItem = monitorItem;

                TimingChartModel.Axes.Add(new LinearAxis
                {
                    Position = AxisPosition.Bottom,
                    IsAxisVisible = true,
                    Minimum = 0.0,
                    Maximum = (double)xMax,
                    AbsoluteMinimum = 0.0,
                    MinorGridlineStyle = LineStyle.Dot,
                    MajorGridlineStyle = LineStyle.Dot,
                    MinorGridlineThickness = 1.0,
                    MajorGridlineThickness = 1.0,
                    IsZoomEnabled = false,
                    StringFormat = "0",
                });

                // The hidden y axis spans -0.1 to 1.1, so the 0 and 1 levels of a digital signal
                // sit 0.1 inside the plot edges instead of on them.
                TimingChartModel.Axes.Add(new LinearAxis
                {
                    Position = AxisPosition.Left,
                    IsAxisVisible = false,
                    Minimum = -0.1,
                    Maximum = 1.1,
                    IsZoomEnabled = false,
                    StringFormat = "0"
                });

                this.LineSeries.Color = OxyColors.RoyalBlue;
                TimingChartModel.Series.Add(this.LineSeries);
                // Passing true makes the plot re-read its series data, not only repaint.
                TimingChartModel.InvalidatePlot(true);
            }

            public ObservableCollection<MonitorItem> DigitalGraphItems { get; } = new ObservableCollection<MonitorItem>();

            private MonitorItem selectedMonitorItem;

            public PlotModel TimingChartModel { get; private set; } = new PlotModelForPreventException();
            public StairStepSeries LineSeries { get; } = new StairStepSeries();

            public event ChangedEventHandler ItemChanged;
            public delegate void ChangedEventHandler(object sender, ParameterArgs e);

            public MonitorItem SelectedMonitorItem
            {
                get
                {
                    return this.selectedMonitorItem;
                }
                set
                {
                    this.selectedMonitorItem = value;
                    OnPropertyChanged(() => this.SelectedMonitorItem);
                    // Subscribers get a null argument and must read SelectedMonitorItem
                    // themselves.
                    this.ItemChanged?.Invoke(this, null);
                }
            }
        }

        /// <summary>
        /// Runs on each polling event and re-raises change notices for computed properties, so
        /// bindings pick up online/offline changes without those properties tracking the device
        /// themselves.
        /// </summary>
        void CheckOnlineState(object sender, PollingEventArgs e)
        {
            OnPropertyChanged(() => this.CanStart);

            OnPropertyChanged(() => this.IsOfflineMode);

            OnPropertyChanged(() => this.IsEnableForceOutputSignalChange);

            OnPropertyChanged(() => this.IsEnableMultiTurnClear);
        }

        public class DeviceVisibleInfo : ViewModelBase
        {
            public DeviceVisibleInfo(ServoAmp amp)
            {
                this.Amp = amp;
                // Items start visible; the column callback is still null here, so no visibility
                // change is pushed during construction.
                this.IsMonitorDisplayItem = true;
            }

            private bool isMonitorDisplayItem;

            public ServoAmp Amp { get; }

            public string DisplayName
            {
                get
                {
                    return this.Amp.DisplayName;
                }
            }

            public bool IsMonitorDisplayItem
            {
                get
                {
                    return this.isMonitorDisplayItem;
                }
                set
                {
                    this.isMonitorDisplayItem = value;
                    OnPropertyChanged(() => this.IsMonitorDisplayItem);
                    // True maps to Visible and false to Collapsed for all of this amp's grid
                    // columns.
                    this.ChangeDataGridColumnsVisibilityAction?.Invoke(this.Amp, this.isMonitorDisplayItem ? Visibility.Visible : Visibility.Collapsed);
                }
            }

            public Action<ServoAmp, Visibility> ChangeDataGridColumnsVisibilityAction { get; set; }

            public void UpdateDisplayName()
            {
                // DisplayName is read straight from the amp, so this must be called after the
                // amp's name changes for the UI to see it.
                this.OnPropertyChanged(() => this.DisplayName);
            }
        }

        /// <summary>
        /// Both real and replay-dummy amps get the current offset mode first, so their items agree
        /// before any offsets are recomputed.
        /// </summary>
        private void PulseReset(bool isModeChanged = false)
        {
            foreach (ServoAmp amp in WelvarexManager.Instance.EditDevices)
            {
                foreach (MonitorItem item in amp.MonitorItemPulse)
                {
                    item.IsPulseOffsetMode = IsPulseOffsetMode;
                }
            }

            foreach (ServoAmp dummyAmp in ReplayDummyDeviceList)
            {
                foreach (MonitorItem item in dummyAmp.MonitorItemPulse)
                {
                    item.IsPulseOffsetMode = IsPulseOffsetMode;
                }
            }

            // Offsets are re-evaluated at the slider position only while idle.
            if (IsMeasuring == false)
            {
                foreach (ServoAmp amp in WelvarexManager.Instance.EditDevices)
                {
                    int offsetTime;
                    // Amps with a zero sampling cycle are skipped, which also avoids dividing by
                    // zero.
                    if (amp.MonitorMeasuredData.SamplingCycle != 0)
                    {
                        // The slider time is snapped down to a whole sample: slider 1234 with
                        // cycle 250 gives index 4 and offsetTime 1000, and the state stamped 1000
                        // is looked up.
                        int index = (int)(SliderValue / amp.MonitorMeasuredData.SamplingCycle);
                        offsetTime = index * amp.MonitorMeasuredData.SamplingCycle;
                        MonitorAmpState state = amp.MonitorMeasuredData.MonitorAmpStateList
                            .Where(x => x != null && x.Time == offsetTime)
                            .FirstOrDefault();
                        if (state == null)
                        {
                            // A missing state is tolerated only at index 0, where the first
                            // recorded state stands in; otherwise the amp is left unchanged.
                            if (index != 0)
                            {
                                continue;
                            }

                            state = amp.MonitorMeasuredData.MonitorAmpStateList.FirstOrDefault();
                            if (state == null)
                            {
                                continue;
                            }
                        }

                        if (isModeChanged)
                        {
                            if (IsPulseOffsetMode)
                            {
                                // Turning offset mode on captures offsets from the state at the
                                // snapped time and copies each item's entry by Id; turning it off
                                // zeroes the items and forgets the stored offsets.
                                SetPulseOffset(amp, offsetTime, state.State);
                                foreach (MonitorItem item in amp.MonitorItemPulse)
                                {
                                    item.OffsetValue = amp.MonitorMeasuredData.OffsetValues[item.Id];
                                }
                            }
                            else
                            {
                                foreach (MonitorItem item in amp.MonitorItemPulse)
                                {
                                    item.OffsetValue = 0;
                                }

                                amp.MonitorMeasuredData.OffsetValues.Clear();
                            }
                        }

                        foreach (MonitorItem item in amp.MonitorItemPulse)
                        {
                            // Assigning OffsetValue to itself reruns its setter with the flag
                            // raised, so each item gets a chance to refresh its shown value even
                            // when the offset did not change.
                            item.IsNeedDisplayValueChanged = true;
                            item.OffsetValue = item.OffsetValue;
                        }

                        // The row index passed is one less than the sample index, so index 0
                        // passes -1.
                        UpdateGridOnSeekPositionValue(amp, index - 1);
                    }
                }
            }

            if (isModeChanged)
            {
                // Replay data is adjusted separately, starting one past the current file position.
                UpdatePulseOffsetForReplayFile(FileCurrentPos + 1, IsPulseOffsetMode);
            }

            if (SelectedMonitorType == MonitorTypes.FilePlayer)
            {
                // In file-player mode the graph axis and position are re-aligned and every replay
                // device's grid is redrawn at the current file position.
                AdjustGraphXaxis(SeekPosition);
                SeekGraph();
                foreach (ServoAmp amp in ReplayDummyDeviceList)
                {
                    UpdateGridOnSeekPositionValue(amp, FileCurrentPos);
                }
            }
        }

        /// <summary>
        /// Writer and reader have separate locks, so a thread writing and a thread reading the same
        /// file do not block each other.
        /// </summary>
        public class TempFileStream : IDisposable
        {
            public object LockFileWriter { get; private set; } = new object();
            public object LockFileReader { get; private set; } = new object();

            public ServoAmp Amp { get; set; }

            public BinaryWriter FileWriter { get; set; }

            public BinaryReader FileReader { get; set; }

            public string FilePath { get; private set; }

            public void CloseTempFile()
            {
                lock (this.LockFileWriter)
                {
                    // Flushing before close ensures buffered samples reach the file before the
                    // reader is released.
                    this.FileWriter?.Flush();
                    this.FileWriter?.Close();
                    this.FileWriter = null;
                }

                lock (this.LockFileReader)
                {
                    this.FileReader?.Close();
                    this.FileReader = null;
                }
            }

            public void CreateTempFile()
            {
                // No file is made without an amp, nor for an offline amp unless it is a replay
                // dummy.
                if (this.Amp == null)
                {
                    return;
                }

                if (this.Amp.IsOfflineMode && this.Amp.IsReplayDummy == false)
                {
                    return;
                }

                var path = AppPath.Instance.MonitorTempFilePath;
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }

                string suffix = string.Empty;
                if (this.Amp.IsReplayDummy)
                {
                    suffix = "_rep";
                }

                // The path is chosen once and reused, so later calls truncate and reopen the same
                // file. For PIN "A1" on a replay dummy it takes the form A1_<ticks>_rep.dat.
                if (string.IsNullOrEmpty(this.FilePath))
                {
                    FilePath = Path.Combine(path, this.Amp.PIN + "_" + DateTime.Now.Ticks.ToString() + suffix + ".dat");
                }

                // Creating or emptying the file first lets both streams open it with
                // FileMode.Open.
                File.WriteAllText(this.FilePath, string.Empty);
                lock (this.LockFileWriter)
                {
                    // FileShare.ReadWrite on both streams is what lets the reader open the file
                    // while the writer still holds it.
                    this.FileWriter = new BinaryWriter(new FileStream(this.FilePath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite));
                }

                lock (this.LockFileReader)
                {
                    this.FileReader = new BinaryReader(new FileStream(this.FilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite));
                }
            }

            ~TempFileStream()
            {
                Dispose(false);
            }

            public void Dispose()
            {
                Dispose(true);
                GC.SuppressFinalize(this);
            }

            private bool disposed = false;

            /// <summary>
            /// Both streams are closed whether called from Dispose or the finalizer, and the
            /// disposed flag makes repeated calls do nothing.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
                if (!this.disposed)
                {
                    if (this.FileWriter != null)
                    {
                        this.FileWriter.Close();
                        this.FileWriter.Dispose();
                        this.FileWriter = null;
                    }

                    if (this.FileReader != null)
                    {
                        this.FileReader.Close();
                        this.FileReader.Dispose();
                        this.FileReader = null;
                    }

                    if (disposing)
                    {
                        System.GC.SuppressFinalize(this);
                    }

                    this.disposed = true;
                }
            }
        }

        /// <summary>
        /// Only the pulse, physical and logical in/out lists receive the display type; internal
        /// items keep theirs.
        /// </summary>
        private void UpdateMinitorTypeList(ServoAmp dev, MonitorDisplayTypes type)
        {
            this.UpdateMinitorType(dev.MonitorItemPulse, type);

            this.UpdateMinitorType(dev.MonitorItemPhysicStatus, type);

            this.UpdateMinitorType(dev.MonitorItemLogicInStatus, type);

            this.UpdateMinitorType(dev.MonitorItemLogicOutStatus, type);
        }

        private void UpdateMinitorType(ObservableCollection<MonitorItem> itemList, MonitorDisplayTypes type)
        {
            foreach (var item in itemList)
            {
                item.MonitorDisplayType = type;
            }
        }

        private ControlModeTypes GetCurrentControlMode(ServoAmp amp)
        {
            // The control mode is read from the first internal item whose Command2FVarNo is 0.
            var command = amp.MonitorItemInternal.FirstOrDefault(i => i.Command2FVarNo == 0)?.CommandValue;

            if (command == null)
            {
                // Position is the default when no such item exists or its value is null.
                return ControlModeTypes.Position;
            }

            // The value is narrowed to a byte before it is cast to the enum.
            return (ControlModeTypes)(byte)command;
        }
    }
}
