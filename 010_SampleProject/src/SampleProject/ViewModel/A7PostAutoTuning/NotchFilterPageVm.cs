/*
 * Backs a page that edits an amplifier's notch filters and related gain and load-fluctuation
 * settings, and can draw a simulated notch response on the parent page's frequency graph. Shown
 * must run first: it picks the selected amplifier, wraps its setting parameters and subscribes to
 * their change events. It also starts a once-per-second poll that reads values back from the
 * amplifier. A user edit to a watched parameter reaches ParameterValueChanged, which writes it to
 * the amplifier's RAM behind a splash and then redraws the simulation. Closing detaches the
 * handlers and the poll, and removes the simulated curve from the shared simulation list.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Controls;
using SolveRex;
using SampleProject.Model.A7PostAutoTuning;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.LoadFluctuationSuppression;
using SampleProject.ViewModel.Pages;
using static SampleProject.Model.A7PostAutoTuning.FilterSimulation;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using System.Threading.Tasks;
using System.Threading;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// The parent page given to the constructor is used for the splash and to reach its
    /// FrequencyGraph. Graph updates only happen when the parent is an A7PostAutoTuningPageVm or a
    /// LoadFluctuationSuppressionBasePageVm.
    /// </summary>
    public class NotchFilterPageVm : PageVmBase, IDeviceConnectionChanged
    {
        /// <summary>
        /// One row of the notch list: a number, a title, an enable flag and the frequency, width
        /// and depth parameters that CreateNotchSimulationWave reads. Rows are built only by
        /// CreateNotchSettings.
        /// </summary>
        public class NotchSetting : ViewModelBase
        {
            private bool isEnable;

            public NotchSetting(int notchNo, bool needInfoIcon, Parameter frequencyParam, Parameter widthParam, Parameter depthParam)
            {
                NotchNo = notchNo;
                // Numbers 1 to 5 get a numbered title from the format resource. Any higher number,
                // which here is only notch 6, gets the custom notch name instead.
                Title = notchNo <= 5 ? string.Format(Resources.NotchNameFormat, notchNo) : Resources.CustomNotchName;
                NeedInfoIcon = needInfoIcon;
                // Every row starts enabled. Only UpdateNotchSettingEnable later turns notches 3
                // and 4 off, based on AdaptFilterMode.
                IsEnable = true;
                FrequencyParam = frequencyParam;
                WidthParam = widthParam;
                DepthParam = depthParam;
            }

            public int NotchNo { get; }

            public string Title { get; }

            public bool NeedInfoIcon { get; }

            public bool IsEnable
            {
                get { return isEnable; }
                set
                {
                    isEnable = value;
                    OnPropertyChanged(() => IsEnable);
                }
            }

            public Parameter FrequencyParam { get; }

            public Parameter WidthParam { get; }

            public Parameter DepthParam { get; }
        }

        /// <summary>
        /// Minimum time in milliseconds that the write splash stays up in ParameterValueChanged.
        /// For example, a write that takes 120 ms is padded with a 380 ms sleep.
        /// </summary>
        private const int MinSplashTime = 500;
        private PageVmBase parentPageVm;
        private GridLength gridColWidthRight;
        private bool isViewNotchFilterOnGraph;
        private double offset;
        private CommonComboxItem selectedMode;
        /// <summary>
        /// Starts at 5000, and IsDetect compares against that same literal. IsDetect is therefore
        /// false until some other value is assigned.
        /// </summary>
        private int frequency = 5000;

        /// <summary>
        /// Every Parameter that GetParameter subscribed to ParameterValueChanged, plus FbGain.
        /// Closing walks this list to detach the handler. Shown clears it at the start, so each
        /// showing builds a fresh set.
        /// </summary>
        private List<Parameter> watchingParameters = new List<Parameter>();

        public ObservableCollection<NotchSetting> NotchSettings { get; } = new ObservableCollection<NotchSetting>();

        public ObservableCollection<CommonComboxItem> ModeList { get; set; } = new ObservableCollection<CommonComboxItem>();

        public NotchFilterPageVm(PageVmBase parentPageVm)
        {
            this.parentPageVm = parentPageVm;
        }

        public GridLength GridColWidthRight
        {
            get { return gridColWidthRight; }
            set
            {
                gridColWidthRight = value;
                OnPropertyChanged(() => GridColWidthRight);
            }
        }

        public ServoAmp SelectedAmp { get; set; }

        /// <summary>
        /// True only when the amplifier exists, reports IsOnline, and IsUsbBP is not true. With no
        /// amplifier selected, both null-conditional checks make it false.
        /// </summary>
        public bool IsOnline => SelectedAmp?.IsOnline == true && SelectedAmp?.IsUsbBP != true;

        public bool IsDetect => Frequency != 5000;

        public int Frequency
        {
            get { return frequency; }
            set
            {
                // Notifications are raised only on a real change. IsDetect is raised too, because
                // it is derived from this value.
                if (frequency != value)
                {
                    frequency = value;
                    OnPropertyChanged(() => Frequency);
                    OnPropertyChanged(() => IsDetect);
                }
            }
        }

        public Parameter AdaptFilterModeParam { get; private set; }

        /// <summary>
        /// The getter casts the wrapped parameter's value and needs AdaptFilterModeParam to be set.
        /// The setter also needs NotchSettings to hold notches 3 and 4, because
        /// UpdateNotchSettingEnable calls First on them. This is why Shown builds the notch rows
        /// before assigning this property.
        /// </summary>
        public int AdaptFilterMode
        {
            get { return (int)AdaptFilterModeParam.Value; }
            set
            {
                AdaptFilterModeParam.Value = value;
                OnPropertyChanged(() => AdaptFilterMode);
                UpdateNotchSettingEnable();
            }
        }

        public bool IsViewNotchFilterOnGraph
        {
            get { return isViewNotchFilterOnGraph; }
            set
            {
                isViewNotchFilterOnGraph = value;
                OnPropertyChanged(() => IsViewNotchFilterOnGraph);
                // Turning the flag on appends a new simulated curve, and turning it off removes
                // it. The graph follows the checkbox directly.
                UpdateFrequencyGraph(isViewNotchFilterOnGraph);
            }
        }

        public double Offset
        {
            get { return offset; }
            set
            {
                // Compares with a tolerance scaled by the larger magnitude, with a floor of 1. For
                // values near 1 this means any difference above double.Epsilon counts as a change.
                // Tiny rounding noise therefore does not trigger a full redraw.
                var changed = Math.Abs(offset - value) > double.Epsilon * Math.Max(1, Math.Max(Math.Abs(offset), Math.Abs(value)));
                offset = value;
                OnPropertyChanged(() => Offset);
                if (IsViewNotchFilterOnGraph && changed)
                {
                    // CreateNotchSimulationWave appends to the shared list instead of replacing,
                    // so the old curve is removed first. Otherwise the graph would hold two notch
                    // curves, one with the old offset.
                    UpdateFrequencyGraph(false);
                    UpdateFrequencyGraph(true);
                }
            }
        }

        public Parameter TorqueFilter1 { get; private set; }

        public Parameter TorqueFilter2Const { get; private set; }

        public Parameter TorqueFilter2Damping { get; private set; }

        public Parameter FirstSpeedLoopGain { get; private set; }

        public Parameter FirstSpeedIntegralTimeConstant { get; private set; }

        public CommonComboxItem SelectedMode
        {
            get { return selectedMode; }
            set
            {
                // Reference comparison: choosing the same combo item again counts as unchanged and
                // skips the write to the amplifier.
                var isChanged = selectedMode != value;
                selectedMode = value;
                OnPropertyChanged(() => SelectedMode);

                if (SelectedMode != null)
                {
                    // The enable flags below are read from SelectedMode.Value, so they are
                    // re-raised by name whenever a non-null mode is set.
                    OnPropertyChanged("IsEnableFbGain");
                    OnPropertyChanged("IsEnableGain");
                    OnPropertyChanged("IsEnableLoadFluctuation");
                    OnPropertyChanged("IsEnableLoadFluctuationFilter");
                    OnPropertyChanged("IsEnableTorqueCompensation");

                    if (isChanged && SelectedAmp != null)
                    {
                        // The control-mode setting is display parameter 0-2 on the first child. It
                        // is updated and passed straight to ParameterValueChanged, because this
                        // object is not one of the wrapped, watched parameters.
                        var param = SelectedAmp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 2).FirstOrDefault();
                        if (param != null)
                        {
                            param.Value = selectedMode.Value;
                            ParameterValueChanged(param);
                        }
                    }
                }
            }
        }

        public Parameter FbGain { get; set; }

        public double FbGainValue
        {
            // Falls back to 0 when the amplifier has no FbGain parameter. The setter ignores
            // writes in that case.
            get { return FbGain?.NumericValue ?? 0; }
            set
            {
                if (FbGain != null)
                {
                    var origin = FbGain.NumericValue;
                    FbGain.NumericValue = value;
                    OnPropertyChanged(() => FbGainValue);
                }
            }
        }

        public bool IsEnableFbGain
        {
            get
            {
                // Rows are indexed by control mode (0 to 2) and columns by the selected mode value
                // (0 to 7). Values outside that range throw IndexOutOfRangeException. For example,
                // control mode 1 and mode 6 enable the gain only when the amplifier IsA6. Control
                // mode 0 and mode 6 defer to IsInertiaAnalysisAndAutoStiffnessEnabled.
                var conditions = new Func<bool>[,]
                {
                    {() => false, () => true, () => true, () => true, () => true, () => false, () => IsInertiaAnalysisAndAutoStiffnessEnabled(), () => IsInertiaAnalysisAndAutoStiffnessEnabled()},
                    {() => false, () => true, () => true, () => true,               () => true, () => false, () => SelectedAmp.IsA6, () => IsInertiaAnalysisAndAutoStiffnessEnabled()},
                    {() => false, () => true, () => true, () => true,               () => false, () => false, () => true,              () => false}
                };

                // Unlike the other enable flags, this getter has no null check on SelectedAmp
                // before reading the control mode.
                var controlMode = (int)GetControlMode();
                var mode = SelectedMode.Value;
                return conditions[controlMode, mode].Invoke();
            }
        }

        public bool IsEnableGain
        {
            get
            {
                if (SelectedAmp == null) return false;
                // Setting 6-32 is looked up every time the getter runs. IsGainEditable reads it
                // only in the cells that call it.
                var param6_32 = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();

                bool IsNotA6() { return !SelectedAmp.IsA6; }
                // Not editable when bit 8 of 6-32 is set and GetBitRangeValue(value, 2, 2) returns
                // 1. For example, a value with bit 8 clear is always editable, whatever the range
                // reads.
                bool IsGainEditable() { return !(BitValueUtility.IsBitStand(param6_32.Value, 8) && BitValueUtility.GetBitRangeValue(param6_32.Value, 2, 2) == 1); }

                // Same 3-by-8 indexing as IsEnableFbGain. Here mode 0 and mode 5 are enabled in
                // every control mode, and modes 1 to 3 are disabled in every control mode.
                var conditions = new Func<bool>[,]
                {
                    {() => true, () => false, () => false, () => false, () => false, () => true, IsGainEditable, IsGainEditable},
                    {() => true, () => false, () => false, () => false, () => false, () => true, IsNotA6,        IsGainEditable},
                    {() => true, () => false, () => false, () => false, () => true,  () => true, () => false,    () => true}
                };

                var controlMode = (int)A7PostAutoTuningModel.GetControlMode(SelectedAmp);
                var mode = SelectedMode.Value;
                return conditions[controlMode, mode].Invoke();
            }
        }

        public bool IsEnableLoadFluctuationSuppression
        {
            // Bit 1 of setting 6-10. A missing parameter reads as false.
            get => LoadFluctuationSuppression != null && BitValueUtility.IsBitStand(LoadFluctuationSuppression.Value, 1);
            set
            {
                if (LoadFluctuationSuppression != null)
                {
                    var original = IsEnableLoadFluctuationSuppression;
                    if (value)
                    {
                        // Math.Pow(2, 1) gives mask 2. For example, a value of 0 becomes 2 and a
                        // value of 16384 becomes 16386. The clear branch ANDs with the complement,
                        // leaving all other bits as they were.
                        LoadFluctuationSuppression.Value |= (long)Math.Pow(2, 1);
                    }
                    else
                    {
                        LoadFluctuationSuppression.Value &= ~(long)Math.Pow(2, 1);
                    }
                }

                // Raised even when LoadFluctuationSuppression is null, so the view re-reads the
                // getter, which then stays false.
                OnPropertyChanged(() => IsEnableLoadFluctuationSuppression);
            }
        }

        public bool IsAutoAdjustmentLoadFluctuationSuppression
        {
            // Bit 14 of the same setting 6-10 that carries the enable bit. Both properties edit
            // one shared value.
            get => LoadFluctuationSuppression != null && BitValueUtility.IsBitStand(LoadFluctuationSuppression.Value, 14);
            set
            {
                if (LoadFluctuationSuppression != null)
                {
                    var original = IsAutoAdjustmentLoadFluctuationSuppression;
                    if (value)
                    {
                        // The mask is 2^14 = 16384. For example, a value of 2 becomes 16386 when
                        // this is turned on.
                        LoadFluctuationSuppression.Value |= (long)Math.Pow(2, 14);
                    }
                    else
                    {
                        LoadFluctuationSuppression.Value &= ~(long)Math.Pow(2, 14);
                    }
                }

                OnPropertyChanged(() => IsAutoAdjustmentLoadFluctuationSuppression);
            }
        }

        public Parameter LoadFluctuationSuppression { get; private set; }

        public Parameter LoadFluctuationGain { get; private set; }

        public Parameter LoadFluctuationFilter { get; private set; }

        public Parameter LoadEstimationFilter { get; private set; }

        public Parameter TorqueCompensationFrequency1 { get; private set; }

        public Parameter TorqueCompensationFrequency2 { get; private set; }

        public Parameter LoadEstimationCount { get; private set; }

        public bool IsEnableLoadFluctuation
        {
            get
            {
                if (SelectedAmp == null) return false;
                // Bit 14 of 6-47 and bits of 6-32 decide the cells in columns 6 and 7. Other cells
                // are constants and never read these two parameters.
                var param6_32 = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                var param6_47 = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault();

                bool IsNotAutoSetting() { return !BitValueUtility.IsBitStand(param6_47.Value, 14); }
                // False only when bit 14 of 6-47 and bit 7 of 6-32 are both set and the 6-32 bit
                // range reads 1. Otherwise the value stays editable in mode 6 of control mode 0.
                bool IsNotAutoSettingWithStiffness() { return !(BitValueUtility.IsBitStand(param6_47.Value, 14) && BitValueUtility.IsBitStand(param6_32.Value, 7) && BitValueUtility.GetBitRangeValue(param6_32.Value, 2, 2) == 1); }

                var conditions = new Func<bool>[,]
                {
                    {() => true, () => false, () => false, () => false, () => false, () => true, IsNotAutoSettingWithStiffness, IsNotAutoSetting},
                    {() => true, () => false, () => false, () => false, () => false, () => true, () => false,                   IsNotAutoSetting},
                    {() => true, () => false, () => false, () => false, () => true,  () => true, () => false,                   IsNotAutoSetting}
                };

                var controlMode = (int)A7PostAutoTuningModel.GetControlMode(SelectedAmp);
                var mode = SelectedMode.Value;
                return conditions[controlMode, mode].Invoke();
            }
        }

        public bool IsEnableLoadFluctuationFilter
        {
            get
            {
                if (SelectedAmp == null) return false;
                var param6_32 = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                var param6_47 = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault();

                bool IsNotAutoSetting() { return !BitValueUtility.IsBitStand(param6_47.Value, 14); }
                bool IsNotAutoSettingWithStiffness() { return !(BitValueUtility.IsBitStand(param6_47.Value, 14) && BitValueUtility.IsBitStand(param6_32.Value, 7) && BitValueUtility.GetBitRangeValue(param6_32.Value, 2, 2) == 1); }

                // Here the middle modes depend on bit 14 of 6-47 instead of being fixed to false.
                // This makes the filter time constant editable in more combinations than the
                // load-fluctuation gain.
                var conditions = new Func<bool>[,]
                {
                    {() => true, IsNotAutoSetting, IsNotAutoSetting, IsNotAutoSetting, IsNotAutoSetting, () => true, IsNotAutoSettingWithStiffness, IsNotAutoSetting},
                    {() => true, IsNotAutoSetting, IsNotAutoSetting, IsNotAutoSetting, IsNotAutoSetting, () => true, IsNotAutoSetting,              IsNotAutoSetting},
                    {() => true, IsNotAutoSetting, IsNotAutoSetting, IsNotAutoSetting, () => true,       () => true, () => false,                   IsNotAutoSetting}
                };

                var controlMode = (int)A7PostAutoTuningModel.GetControlMode(SelectedAmp);
                var mode = SelectedMode.Value;
                return conditions[controlMode, mode].Invoke();
            }
        }

        public bool IsEnableTorqueCompensation
        {
            get
            {
                if (SelectedAmp == null) return false;
                // Editable in modes 0 and 5 for every control mode. In mode 6 it is editable only
                // for control mode 1 on a non-A6 amplifier. In mode 7 it is editable only for
                // control mode 2.
                var conditions = new Func<bool>[,]
                {
                    {() => true, () => false, () => false, () => false, () => false, () => true, () => false, () => false},
                    {() => true, () => false, () => false, () => false, () => false, () => true, () => IsTorqueCompensationAvailable(),  () => false},
                    {() => true, () => false, () => false, () => false, () => true,  () => true, () => false,  () => true}
                };

                var controlMode = (int)A7PostAutoTuningModel.GetControlMode(SelectedAmp);
                var mode = SelectedMode.Value;
                return conditions[controlMode, mode].Invoke();
            }
        }

        public override void Shown()
        {
            // Wrappers from a previous showing are dropped from the list here, but their handlers
            // were already detached by Closing.
            watchingParameters.Clear();
            // Uses the first device that is both selected and has children. With none, the page
            // keeps its previous properties and no poll is started.
            SelectedAmp = WelvarexManager.Instance.EditDevices.Where(d => d.IsSelected && d.HasChildrenItem).FirstOrDefault();
            if (SelectedAmp == null) return;
            CreateModePulldown();
            // AdaptFilterModeParam must be set, and CreateNotchSettings must run, before the
            // AdaptFilterMode assignment further down. That setter reads the parameter and looks
            // up notches 3 and 4.
            AdaptFilterModeParam = GetParameter(2, 0);
            CreateNotchSettings();
            TorqueFilter1 = GetParameter(1, 4);
            TorqueFilter2Const = GetParameter(6, 42);
            TorqueFilter2Damping = GetParameter(6, 43);
            FirstSpeedLoopGain = GetParameter(1, 1);
            FirstSpeedIntegralTimeConstant = GetParameter(1, 2);
            FbGain = A7PostAutoTuningModel.GetFbGainParameter(SelectedAmp);
            // FbGain comes from the model rather than GetParameter, so it is added to the watch
            // list here. Closing then detaches the handler from it as well.
            if (FbGain != null && !watchingParameters.Any(p => p == FbGain)) watchingParameters.Add(FbGain);
            OnPropertyChanged(() => FbGain);
            OnPropertyChanged(() => FbGainValue);

            var controlModeParam = SelectedAmp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 2).FirstOrDefault();
            // The backing field is assigned directly, so the SelectedMode setter's write to the
            // amplifier is skipped. Notification is raised by hand on the next line.
            selectedMode = ModeList.Where(x => x.Value == controlModeParam.Value).FirstOrDefault();
            OnPropertyChanged(() => SelectedMode);
            OnPropertyChanged(() => IsOnline);
            // A second, unwatched wrapper of setting 2-0 supplies the start value, and 0 is used
            // when the parameter is missing. The assignment then runs UpdateNotchSettingEnable.
            AdaptFilterMode = (int?)GetParameter(2, 0, false)?.Value ?? 0;

            // Notchフィルタのシミュレーション波形が表示されていないなら、再生成する。
            if (parentPageVm is A7PostAutoTuningPageVm tuneVm)
            if (!tuneVm.FrequencyGraph.FrequencyDatas
                .Any(x => x.Type == WaveGraphicData.DataType.Simulation
                          && x.FrequencyParameter != null
                          && x.FrequencyParameter.SelectedMeasurementModeItem == Resources.FftModeNotchFilter)
                && IsViewNotchFilterOnGraph)
            {
                // Redraws only when the checkbox is on but the shared data has no notch-mode
                // simulation curve. This avoids adding a duplicate when the curve is still
                // present.
                UpdateFrequencyGraph(IsViewNotchFilterOnGraph);
            }

            LoadFluctuationSuppression = GetParameter(6, 10);
            // 6-10 is subscribed twice: to ParameterValueChanged by GetParameter, and here to the
            // refresh of its two bit properties.
            if (LoadFluctuationSuppression != null) LoadFluctuationSuppression.ParameterValueChangeEventHandler += UpdatedLoadFluctuationSuppression;
            LoadFluctuationGain = GetParameter(6, 23);
            LoadFluctuationFilter = GetParameter(6, 24);
            LoadEstimationFilter = GetParameter(6, 73);
            TorqueCompensationFrequency1 = GetParameter(6, 74);
            TorqueCompensationFrequency2 = GetParameter(6, 75);
            LoadEstimationCount = GetParameter(6, 76);
            OnPropertyChanged(() => IsEnableLoadFluctuation);
            OnPropertyChanged(() => IsEnableLoadFluctuationFilter);
            OnPropertyChanged(() => IsEnableTorqueCompensation);

            // Removing before adding keeps a single subscription even when Shown runs several
            // times without Closing in between.
            PollingManager.Instance.Event_Every1sec -= SyncReadParamters;
            PollingManager.Instance.Event_Every1sec += SyncReadParamters;
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            if (LoadFluctuationSuppression != null) LoadFluctuationSuppression.ParameterValueChangeEventHandler -= UpdatedLoadFluctuationSuppression;
            foreach (var param in watchingParameters)
            {
                // This only detaches what GetParameter or Shown subscribed. The FbGain handler
                // that SyncReadParamters re-attaches is the same handler, so it is covered too.
                param.ParameterValueChangeEventHandler -= ParameterValueChanged;
            };

            // Notchフィルタのシミュレーション波形を削除
            if (IsViewNotchFilterOnGraph)
            {
                // Removes the curve from the shared simulation list so it does not stay on the
                // graph after this page closes. The flag itself keeps its value for the next
                // Shown.
                UpdateFrequencyGraph(false);
            }

            PollingManager.Instance.Event_Every1sec -= SyncReadParamters;
            return false;
        }

        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Ignores connection changes for other amplifiers. The mode and notch state are
            // refreshed only when the selected one is online.
            if (devs.Contains(SelectedAmp))
            {
                OnPropertyChanged(() => IsOnline);
                if (IsOnline)
                {
                    OnPropertyChanged(() => AdaptFilterMode);
                    UpdateNotchSettingEnable();
                    SelectedModePropertyChanged();
                }
            }
        }

        public void CreateModePulldown()
        {
            ModeList.Clear();
            // The property is replaced by the collection from the model instead of being filled
            // in. SelectedModePropertyChanged later raises ModeList by name so bindings pick up
            // the new instance.
            ModeList = A7PostAutoTuningModel.GetAutoTuningModeStr(SelectedAmp);

        }

        private void CreateNotchSettings()
        {
            int i = 1;
            NotchSettings.Clear();
            // Each row uses three consecutive parameters in group 2: frequency, width and depth.
            // Notches 3 and 4 are built with NeedInfoIcon true. These are the same two that
            // UpdateNotchSettingEnable can disable.
            NotchSettings.Add(new NotchSetting(i++, false, GetParameter(2, 1), GetParameter(2, 2), GetParameter(2, 3)));
            NotchSettings.Add(new NotchSetting(i++, false, GetParameter(2, 4), GetParameter(2, 5), GetParameter(2, 6)));
            NotchSettings.Add(new NotchSetting(i++, true, GetParameter(2, 7), GetParameter(2, 8), GetParameter(2, 9)));
            NotchSettings.Add(new NotchSetting(i++, true, GetParameter(2, 10), GetParameter(2, 11), GetParameter(2, 12)));
            NotchSettings.Add(new NotchSetting(i++, false, GetParameter(2, 24), GetParameter(2, 25), GetParameter(2, 26)));
            // A6シリーズのときには、6番のノッチフィルタは無視。
            if(!SelectedAmp.IsA6)
            {
                NotchSettings.Add(new NotchSetting(i++, false, GetParameter(2, 42), GetParameter(2, 43), GetParameter(2, 44)));
            }
        }

        private void UpdateNotchSettingEnable()
        {
            // Notch 3 is disabled when AdaptFilterMode is 1, 2 or 5. Notch 4 is disabled only for
            // 2 or 5. For example, mode 1 leaves notch 4 enabled and turns notch 3 off, and mode 0
            // enables both.
            var ignoreList3 = new int[] { 1, 2, 5 };
            NotchSettings.Where(x => x.NotchNo == 3).First().IsEnable = !ignoreList3.Any(x => x == AdaptFilterMode);

            var ignoreList4 = new int[] { 2, 5 };
            NotchSettings.Where(x => x.NotchNo == 4).First().IsEnable = !ignoreList4.Any(x => x == AdaptFilterMode);
        }

        private Parameter GetParameter(int assrotment, int no, bool needWatch = true)
        {
            // Looks up the setting by group and number on the first child amplifier. It returns
            // null when no amplifier is selected or no such setting exists.
            var source = SelectedAmp?.Childs[0]
                .SettingParameters
                .Where(p => p.Assrotment == assrotment && p.No == no).FirstOrDefault();
            // Returns a new Parameter built from the found setting, not the setting itself. The
            // handlers and the watch list attach to that new object.
            var param = source != null ? new Parameter(source, false, true) : null;

            if (param != null)
            {
                if (needWatch)
                {
                    // Removing before adding keeps at most one ParameterValueChanged subscription
                    // on this wrapper.
                    param.ParameterValueChangeEventHandler -= ParameterValueChanged;
                    param.ParameterValueChangeEventHandler += ParameterValueChanged;

                    if (!watchingParameters.Any(p => p == param)) watchingParameters.Add(param);
                }

                return param;
            }

            return null;
        }

        /// <summary>
        /// async void event handler. Connection polling is paused for the write and resumed
        /// afterwards. A second edit during a write starts its own run of this method.
        /// </summary>
        private async void ParameterValueChanged(Parameter param)
        {
            if (param == null) return;

            WelvarexManager.Instance.ChangeConnectionPolling(SelectedAmp, false);
            parentPageVm.ShowSplash(Resources.MsgParameterWriting, null);

            // The RAM write runs on a worker thread so the UI can show the splash. If the write
            // finishes in under MinSplashTime, the thread sleeps for the rest of that time.
            var isSuccessWrite = await Task.Run(() =>
            {
                var timeStart = DateTime.Now;
                var isSuccess = SelectedAmp.WriteParameterToRAM(param, param.Value);
                var writeTime = DateTime.Now - timeStart;
                if (writeTime.TotalMilliseconds < (double)MinSplashTime)
                {
                    Thread.Sleep(MinSplashTime - (int)writeTime.TotalMilliseconds);
                }

                return isSuccess;
            });

            // Speed loop gain and integral time are re-raised after every write. The view re-reads
            // them whichever parameter was written.
            OnPropertyChanged(() => FirstSpeedLoopGain);
            OnPropertyChanged(() => FirstSpeedIntegralTimeConstant);

            WelvarexManager.Instance.ChangeConnectionPolling(SelectedAmp, true);
            parentPageVm.CloseSplash();
            // A failed write only shows an error dialog. The wrapper keeps the edited value, and
            // the next poll cycle overwrites it with what the amplifier reports.
            if (!isSuccessWrite) MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam, Application.Current.MainWindow);

            // Redraws the simulated curve with the new values, removing the old curve before
            // adding, because each add appends a new entry.
            Application.Current.Dispatcher.Invoke(() =>
            {
                if (IsViewNotchFilterOnGraph)
                {
                    UpdateFrequencyGraph(false);
                    UpdateFrequencyGraph(true);
                }
            });
        }

        private void UpdateFrequencyGraph(bool isView)
        {
            // When showing, the curve is added before the graph is told to show it. When hiding,
            // the graph is told first and the data is removed afterwards.
            if (isView)
            {
                CreateNotchSimulationWave();

                if (parentPageVm is A7PostAutoTuningPageVm tuningVm)
                {
                    tuningVm.FrequencyGraph.SetNotchSimulationWaveViewState(isView);
                }
                else if (parentPageVm is LoadFluctuationSuppressionBasePageVm suppressionVm)
                {
                    suppressionVm.FrequencyGraph.SetNotchSimulationWaveViewState(isView);
                }
            }
            else
            {
                if (parentPageVm is A7PostAutoTuningPageVm tuningVm)
                {
                    tuningVm.FrequencyGraph.SetNotchSimulationWaveViewState(isView);
                }
                else if (parentPageVm is LoadFluctuationSuppressionBasePageVm suppressionVm)
                {
                    suppressionVm.FrequencyGraph.SetNotchSimulationWaveViewState(isView);
                }
                DeleteNotchSimulationWave();
            }
        }

        private void CreateNotchSimulationWave()
        {
            // ListViewに表示されているパラメータを使用して更新
            var notch1 = NotchSettings.Where(x => x.NotchNo == 1).FirstOrDefault();
            var notch2 = NotchSettings.Where(x => x.NotchNo == 2).FirstOrDefault();
            var notch3 = NotchSettings.Where(x => x.NotchNo == 3).FirstOrDefault();
            var notch4 = NotchSettings.Where(x => x.NotchNo == 4).FirstOrDefault();
            var notch5 = NotchSettings.Where(x => x.NotchNo == 5).FirstOrDefault();
            var notch6 = NotchSettings.Where(x => x.NotchNo == 6).FirstOrDefault();
            // A6シリーズのときはノッチフィルタの6番目はないため、何もしないフィルタとなる値を疑似的に作成する。
            NotchParam notch6values;
            if(SelectedAmp.IsA6)
            {
                notch6values = new NotchParam(5000, 0, 0);
            }
            else
            {
                // Casts all three parameters to int. This needs notch 6 to exist, which
                // CreateNotchSettings ensures for non-A6 amplifiers.
                notch6values = new NotchParam((int)notch6.FrequencyParam.Value, (int)notch6.WidthParam.Value, (int)notch6.DepthParam.Value);
            }

            // FilterSimulation.NotchFilter (statically imported) combines all six notches with
            // torque filter 1 and the second torque filter's constant and damping. Each row of the
            // result holds frequency, gain and phase in columns 0, 1 and 2.
            var simulationData = NotchFilter(2668,
                new NotchParam((int)notch1.FrequencyParam.Value, (int)notch1.WidthParam.Value, (int)notch1.DepthParam.Value),
                new NotchParam((int)notch2.FrequencyParam.Value, (int)notch2.WidthParam.Value, (int)notch2.DepthParam.Value),
                new NotchParam((int)notch3.FrequencyParam.Value, (int)notch3.WidthParam.Value, (int)notch3.DepthParam.Value),
                new NotchParam((int)notch4.FrequencyParam.Value, (int)notch4.WidthParam.Value, (int)notch4.DepthParam.Value),
                new NotchParam((int)notch5.FrequencyParam.Value, (int)notch5.WidthParam.Value, (int)notch5.DepthParam.Value),
                notch6values,
                (int)TorqueFilter1.Value,
                (int)TorqueFilter2Const.Value,
                (int)TorqueFilter2Damping.Value);

            // Tagging the entry with the notch-filter mode item lets Shown detect it and
            // DeleteNotchSimulationWave remove it.
            var measurementData = new FrequencyData(WaveGraphicData.DataType.Simulation, 0, string.Empty, DateTime.Now, string.Empty, string.Empty)
            {
                FrequencyParameter = new FrequencyParameter(string.Empty)
                {
                    SelectedMeasurementModeItem = Resources.FftModeNotchFilter
                }
            };

            for (var i = 0; i < simulationData.GetLength(0); i++)
            {
                measurementData.Datas.Add(new FrequencyData.MeasurementData(simulationData[i, 0], simulationData[i, 1], simulationData[i, 2]));
                measurementData.FreqList.Add(simulationData[i, 0]);
                // Only the plotted gain list is shifted by Offset, while Datas keeps the raw gain.
                // For example, a simulated -3 dB point with Offset 10 is plotted at 7.
                measurementData.Gain1List.Add(simulationData[i, 1] + offset);
                measurementData.Phase1List.Add(simulationData[i, 2]);
            }
            WelvarexManager.Instance.SimulationFFTDatas.Add(measurementData);
        }

        private void DeleteNotchSimulationWave()
        {
            // Removes every simulation entry tagged with the notch-filter mode, not only the one
            // this instance added.
            WelvarexManager.Instance.SimulationFFTDatas.RemoveAll(x => x.FrequencyParameter.SelectedMeasurementModeItem == Resources.FftModeNotchFilter);
        }

        private A7PostAutoTuningControlMode GetControlMode() => A7PostAutoTuningModel.GetControlMode(SelectedAmp);

        private void UpdatedLoadFluctuationSuppression(Parameter param)
        {
            OnPropertyChanged(() => IsEnableLoadFluctuationSuppression);
            OnPropertyChanged(() => IsAutoAdjustmentLoadFluctuationSuppression);
        }

        /// <summary>
        /// Runs every second from the polling manager while the page is shown. It copies values
        /// read from the amplifier into the wrappers, and does nothing for a parameter whose read
        /// fails.
        /// </summary>
        private void SyncReadParamters(object sender, PollingEventArgs e)
        {
            // アンプから値を読み出して、制御モードを画面に反映する。
            var controlModeParam = SelectedAmp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 2).FirstOrDefault();
            if (controlModeParam != null)
            {
                if (SelectedAmp.ReadParameter(controlModeParam.Assrotment, controlModeParam.No, out long value))
                {
                    // Sets the backing field without the SelectedMode setter, so a polled mode is
                    // not written back to the amplifier. If no item matches the value, the
                    // selection becomes null.
                    selectedMode = ModeList.Where(x => x.Value == (int)value).FirstOrDefault();
                    SelectedModePropertyChanged();
                }
            }

            // アンプから値を読み出して、速度ループゲインの画面に反映する。
            if (FbGain != null && SelectedAmp.ReadParameter(FbGain.Assrotment, FbGain.No, out long fbgainreadback))
            {
                // The write handler is detached around each assignment. If setting Value raises
                // the change event, a polled value then cannot trigger a RAM write of itself. The
                // same pattern repeats for every parameter below.
                FbGain.ParameterValueChangeEventHandler -= ParameterValueChanged;
                FbGain.Value = fbgainreadback;
                FbGain.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => FbGainValue);
            }

            // アンプから値を読み出して、速度第1ゲインの画面に反映する。
            if (FirstSpeedLoopGain != null && SelectedAmp.ReadParameter(FirstSpeedLoopGain.Assrotment, FirstSpeedLoopGain.No, out long firstspdgainreadback))
            {
                FirstSpeedLoopGain.ParameterValueChangeEventHandler -= ParameterValueChanged;
                FirstSpeedLoopGain.Value = firstspdgainreadback;
                FirstSpeedLoopGain.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => FirstSpeedLoopGain);
            }

            // アンプから値を読み出して、速度第1時定数の画面に反映する。
            if (FirstSpeedIntegralTimeConstant != null && SelectedAmp.ReadParameter(FirstSpeedIntegralTimeConstant.Assrotment, FirstSpeedIntegralTimeConstant.No, out long firstspdintegrationreadback))
            {
                FirstSpeedIntegralTimeConstant.ParameterValueChangeEventHandler -= ParameterValueChanged;
                FirstSpeedIntegralTimeConstant.Value = firstspdintegrationreadback;
                FirstSpeedIntegralTimeConstant.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => FirstSpeedIntegralTimeConstant);
            }

            // アンプから値を読み出して、負荷変動抑制機能設定 の画面に反映する。
            if (LoadFluctuationSuppression != null && SelectedAmp.ReadParameter(LoadFluctuationSuppression.Assrotment, LoadFluctuationSuppression.No, out long loadfluctuation))
            {
                // Only ParameterValueChanged is detached here. UpdatedLoadFluctuationSuppression
                // stays attached, and the two bit properties are also raised by hand just after.
                LoadFluctuationSuppression.ParameterValueChangeEventHandler -= ParameterValueChanged;
                LoadFluctuationSuppression.Value = loadfluctuation;
                LoadFluctuationSuppression.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => IsEnableLoadFluctuationSuppression);
                OnPropertyChanged(() => IsAutoAdjustmentLoadFluctuationSuppression);
            }

            // アンプから値を読み出して、負荷変動抑制ゲイン の画面に反映する。
            if (LoadFluctuationGain != null && SelectedAmp.ReadParameter(LoadFluctuationGain.Assrotment, LoadFluctuationGain.No, out long loadfluctuationgain))
            {
                LoadFluctuationGain.ParameterValueChangeEventHandler -= ParameterValueChanged;
                LoadFluctuationGain.Value = loadfluctuationgain;
                LoadFluctuationGain.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => LoadFluctuationGain);
            }

            // アンプから値を読み出して、負荷変動抑制フィルタ時定数 の画面に反映する。
            if (LoadFluctuationFilter != null && SelectedAmp.ReadParameter(LoadFluctuationFilter.Assrotment, LoadFluctuationFilter.No, out long loadfluctuationfilter))
            {
                LoadFluctuationFilter.ParameterValueChangeEventHandler -= ParameterValueChanged;
                LoadFluctuationFilter.Value = loadfluctuationfilter;
                LoadFluctuationFilter.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => LoadFluctuationFilter);
            }

            // アンプから値を読み出して、負荷推定機能フィルタ時定数 の画面に反映する。
            if (LoadEstimationFilter != null && SelectedAmp.ReadParameter(LoadEstimationFilter.Assrotment, LoadEstimationFilter.No, out long loadflutionestimation))
            {
                LoadEstimationFilter.ParameterValueChangeEventHandler -= ParameterValueChanged;
                LoadEstimationFilter.Value = loadflutionestimation;
                LoadEstimationFilter.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => LoadEstimationFilter);
            }

            // アンプから値を読み出して、トルク補償周波数1 の画面に反映する。
            if (TorqueCompensationFrequency1 != null && SelectedAmp.ReadParameter(TorqueCompensationFrequency1.Assrotment, TorqueCompensationFrequency1.No, out long torquecfrequency1))
            {
                TorqueCompensationFrequency1.ParameterValueChangeEventHandler -= ParameterValueChanged;
                TorqueCompensationFrequency1.Value = torquecfrequency1;
                TorqueCompensationFrequency1.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => TorqueCompensationFrequency1);
            }

            // アンプから値を読み出して、トルク補償周波数2 の画面に反映する。
            if (TorqueCompensationFrequency2 != null && SelectedAmp.ReadParameter(TorqueCompensationFrequency2.Assrotment, TorqueCompensationFrequency2.No, out long torquecfrequency2))
            {
                TorqueCompensationFrequency2.ParameterValueChangeEventHandler -= ParameterValueChanged;
                TorqueCompensationFrequency2.Value = torquecfrequency2;
                TorqueCompensationFrequency2.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => TorqueCompensationFrequency2);
            }

            // アンプから値を読み出して、負荷推定回数 の画面に反映する。
            if (LoadEstimationCount != null && SelectedAmp.ReadParameter(LoadEstimationCount.Assrotment, LoadEstimationCount.No, out long loadflutionestimationcount))
            {
                LoadEstimationCount.ParameterValueChangeEventHandler -= ParameterValueChanged;
                LoadEstimationCount.Value = loadflutionestimationcount;
                LoadEstimationCount.ParameterValueChangeEventHandler += ParameterValueChanged;
                OnPropertyChanged(() => LoadEstimationCount);
            }
        }

        private void SelectedModePropertyChanged()
        {
            // Raises each dependent property by name after the mode changes outside the
            // SelectedMode setter, for example from the poll or a reconnect.
            OnPropertyChanged("ModeList");
            OnPropertyChanged("SelectedMode");
            OnPropertyChanged("IsEnableFbGain");
            OnPropertyChanged("IsEnableGain");
            OnPropertyChanged("IsEnableLoadFluctuationFilter");
            OnPropertyChanged("IsEnableLoadFluctuation");
            OnPropertyChanged("IsEnableLoadFluctuationSuppression");
            OnPropertyChanged("IsEnableTorqueCompensation");
        }
        /// <summary>
        /// [IsEnableFbGain] 負荷イナーシャ解析および剛性自動設定が有効か確認する。
        /// </summary>
        bool IsInertiaAnalysisAndAutoStiffnessEnabled()
        {
            // ゲイン調整モードか確認
            var param = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();

            // 負荷イナーシャ解析および剛性自動設定が有効か確認
            return BitValueUtility.IsBitStand(param.Value, 7) && BitValueUtility.GetBitRangeValue(param.Value, 2, 2) == 1;
        }

        /// <summary>
        /// [IsEnableTorqueCompensation] トルク補償が使用可能か確認する.
        /// </summary>
        bool IsTorqueCompensationAvailable()
        {
            // Used in the torque compensation table only for control mode 1 and mode 6.
            return !SelectedAmp.IsA6;
        }
    }
}
