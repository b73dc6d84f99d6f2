/*
 * Holds the settings for an AI tuning run of a servo amplifier. The constructor seeds them from
 * the amplifier's first motor child: the stabilization range, the tunable parameters, a fixed set
 * of wave-graph channels and one default running pattern. SetLoadData and SaveAITunigSettingFile
 * carry the same fields to and from an AITuningPreferenceDatas object, which is stored as JSON.
 * The static helpers check the amplifier's parameters before tuning starts and write the
 * preparatory values to RAM. BackupParameter must run before RecoveryParameter, because recovery
 * writes back only what the backup collected.
 */
namespace SampleProject.Model.AITuning
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.IO;
    using System.Linq;
    using System.Windows;
    using SolveRex;
    using SampleProject.Model.Device;
    using SampleProject.Model.Logs;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;
    using SampleProject.Model.WaveGraphic;
    using SampleProject.Properties;
    using SampleProject.Utility;
    using SampleProject.ViewModel;

    /// <summary>Preferences for the system.</summary>
    public class AITuningPreference : ViewModelBase
    {
        /// <summary>The judge target</summary>
        private JudgeTargetEnum judgeTarget;

        /// <summary>The stabilization range</summary>
        private int stabilizationRange;

        /// <summary>The stabilization range v</summary>
        private double stabilizationRangeV;

        /// <summary>The stabilization time</summary>
        private double stabilizationTime;

        /// <summary>The evaluation data offset</summary>
        private int evalDataOffset = 10;

        /// <summary>The evaluation data moving average count</summary>
        private int evalDataMovingAverageCount = 9;

        /// <summary>The judge type</summary>
        private JudgeTypeEnum judgeType = JudgeTypeEnum.ActuatingCycle;

        /// <summary>The judge time</summary>
        private int judgeTime = 10;

        /// <summary>The actuating cycle</summary>
        private int actuatingCycle = 20000;

        /// <summary>The purpose type</summary>
        private PurposeTypeEnum purposeType = PurposeTypeEnum.Locationg;

        /// <summary>The input method</summary>
        private InputMethodEnum inputMethod = InputMethodEnum.TrialRun;

        /// <summary>The number of motion condition</summary>
        private int numMotionCondition = 1;

        /// <summary>Name of the omt file</summary>
        private string omtFileName = FontIcon.NoData;

        /// <summary>Initializes a new instance of the <see cref="AITuningPreference"/> class.</summary>
        /// <param name="amp">The amp.</param>
        public AITuningPreference(ServoAmp amp)
        {
            // The range value and its limits come from setting parameter 0x04/0x1F of the first
            // child. If that parameter is absent, all three stay at 0.
            var stabilizationRangeParameter = amp.Childs[0].SettingParameters.FirstOrDefault(p => p.Assrotment == 0x04 && p.No == 0x1F);
            if (stabilizationRangeParameter != null)
            {
                this.StabilizationRange = (int)stabilizationRangeParameter.Value;
                this.StabilizationRangeMin = (int)stabilizationRangeParameter.Min;
                this.StabilizationRangeMax = (int)stabilizationRangeParameter.Max;
            }

            // This runs before the measurement items are built, and replaces the Params collection
            // wholesale.
            this.InitParamTuneSettings(amp.Childs[0]);

            // A6 amplifiers get four fixed channels and no 0xFE. Other amplifiers get five,
            // including 0xFE, the evaluation target id used for the analog sensor. This matches
            // CanUseJudgeTargetAnalogSensor, which rejects A6.
            this.FixMeasureItemIds = amp.IsA6 ? new int[] { 0x01, 0x04, 0x1E, 0x10 } : new int[] { 0x01, 0x04, 0x1E, 0xFE, 0x1F };
            foreach (var id in this.FixMeasureItemIds)
            {
                if (amp.WaveGraphItems.FirstOrDefault(x => x.Id == id) != null)
                {
                    // The evaluation-target flag uses judgeTarget's default value, because nothing
                    // has set JudgeTarget yet.
                    this.MeasurementItems.Add(new MeasurementItem(
                        amp.WaveGraphItems.FirstOrDefault(x => x.Id == id),
                        PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, id, amp.Childs[0].SettingParameters, Motor.MotorType.Common),
                        id == this.EvaluationTargetId));
                }
            }

            // A new preference always starts with exactly one running pattern, numbered 1.
            this.RunningPatterns.Add(new RunningPattern() { No = 1 });

            // A fresh wave-graphic parameter for this product, taking only the minimum sampling
            // cycle and the boot sampling cycle from the amplifier's current settings.
            this.WaveGraphicParameter = new WaveGraphicParameter(amp.ProductNo);
            this.WaveGraphicParameter.SamplingCycleMin = amp.WaveGraphicParameter.SamplingCycleMin;
            this.WaveGraphicParameter.BootParameter.SamplingCycle = amp.WaveGraphicParameter.BootParameter.SamplingCycle;
            // Each fixed id fills channel i in order, even when the amplifier has no matching
            // WaveGraphItem. Channels must therefore hold at least four entries on A6 and five
            // otherwise.
            for (int i = 0; i < this.FixMeasureItemIds.Length; ++i)
            {
                this.WaveGraphicParameter.MeasurementParameter.Channels[i] = (ushort)this.FixMeasureItemIds[i];
            }
        }

        /// <summary>Gets or sets the sensor setting.</summary>
        /// <value>The sensor setting.</value>
        public AITuningSensorSetting SensorSetting { get; set; } = new AITuningSensorSetting();

        /// <summary>Gets or sets the parameters.</summary>
        /// <value>The parameters.</value>
        public ObservableCollection<ParamTuneSetting> Params { get; private set; } = new ObservableCollection<ParamTuneSetting>();

        /// <summary>Gets or sets the measurement items.</summary>
        /// <value>The measurement items.</value>
        public ObservableCollection<MeasurementItem> MeasurementItems { get; private set; } = new ObservableCollection<MeasurementItem>();

        /// <summary>Gets the maximum number motion condition.</summary>
        /// <value>The maximum number motion condition.</value>
        public int MaximumNumMotionCondition { get; } = 100;

        /// <summary>Gets the minimum number motion condition.</summary>
        /// <value>The minimum number motion condition.</value>
        public int MinimumNumMotionCondition { get; } = 1;

        /// <summary>Gets or sets the running patterns.</summary>
        /// <value>The running patterns.</value>
        public ObservableCollection<RunningPattern> RunningPatterns { get; private set; } = new ObservableCollection<RunningPattern>();

        /// <summary>Gets or sets the saved backup parameters.</summary>
        /// <value>The backup parameters.</value>
        public List<Parameter> BackupParameters { get; private set; } = new List<Parameter>();

        /// <summary>Gets the fix measure item ids.</summary>
        public int[] FixMeasureItemIds { get; }

        /// <summary>Gets or sets the wave graphic parameter.</summary>
        /// <value>The wave graphic parameter.</value>
        public WaveGraphicParameter WaveGraphicParameter { get; private set; }

        /// <summary>Gets or sets the judge target.</summary>
        /// <value>The judge target.</value>
        public JudgeTargetEnum JudgeTarget
        {
            get
            {
                return this.judgeTarget;
            }

            set
            {
                // There is no equality guard. Assigning the same value again still notifies,
                // recomputes the flags and, for AnalogSensor, shows the warning again.
                this.judgeTarget = value;
                this.OnPropertyChanged(() => this.JudgeTarget);
                // EvaluationTargetId depends on judgeTarget, so the flag on each existing item is
                // recomputed here. Only the item whose Id matches ends up true.
                foreach (var item in this.MeasurementItems)
                {
                    item.IsEvaluationTarget = item.WaveGraphItem.Id == this.EvaluationTargetId;
                }

                if (this.judgeTarget == JudgeTargetEnum.AnalogSensor)
                {
                    // Dispatcher.Invoke runs the dialog on the UI thread and blocks the caller
                    // until the user closes it.
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        string text = Resources.MsgAITuningAnalogSensorWarning;
                        MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.OK,
                            text,
                            Application.Current.MainWindow);
                    });
                }
            }
        }

        /// <summary>Gets or sets the evaluation data offset.</summary>
        /// <value>The evaluation data offset.</value>
        public int EvalDataOffset
        {
            get
            {
                return this.evalDataOffset;
            }

            set
            {
                // This setter and EvalDataMovingAverageCount below have no equality check, so they
                // notify on every assignment.
                this.evalDataOffset = value;
                this.OnPropertyChanged(() => this.EvalDataOffset);
            }
        }

        /// <summary>Gets or sets the evaluation data moving average count.</summary>
        /// <value>The evaluation data moving average count.</value>
        public int EvalDataMovingAverageCount
        {
            get
            {
                return this.evalDataMovingAverageCount;
            }

            set
            {
                this.evalDataMovingAverageCount = value;
                this.OnPropertyChanged(() => this.EvalDataMovingAverageCount);
            }
        }

        /// <summary>Gets or sets the stabilization range.</summary>
        /// <value>The stabilization range.</value>
        public int StabilizationRange
        {
            get
            {
                return this.stabilizationRange;
            }

            set
            {
                // Returning early when the value is unchanged suppresses redundant notifications.
                // This matters because StabilizationRangeV assigns here on every change.
                if (this.stabilizationRange == value)
                {
                    return;
                }

                this.stabilizationRange = value;
                this.OnPropertyChanged(() => this.StabilizationRange);
            }
        }

        /// <summary>Gets or sets the stabilization range v.</summary>
        /// <value>The stabilization range v.</value>
        public double StabilizationRangeV
        {
            get
            {
                return this.stabilizationRangeV;
            }

            set
            {
                // The volt value is stored as given. It is then converted into the integer
                // StabilizationRange, so both properties stay in step.
                this.stabilizationRangeV = value;
                this.OnPropertyChanged(() => this.StabilizationRangeV);

                // Math.Round uses banker's rounding by default. For example, 12.5 becomes 12 and
                // 13.5 becomes 14 before the cast to int.
                this.StabilizationRange = (int)(Math.Round(value * AITuningSensorSetting.VoltageToLsb));
            }
        }

        /// <summary>Gets or sets the minimum.</summary>
        /// <value>The minimum.</value>
        public int StabilizationRangeMin { get; set; }

        /// <summary>Gets or sets the maximum.</summary>
        /// <value>The maximum.</value>
        public int StabilizationRangeMax { get; set; }

        /// <summary>Gets or sets the stabilization time.</summary>
        /// <value>The stabilization time.</value>
        public double StabilizationTime
        {
            get
            {
                return this.stabilizationTime;
            }

            set
            {
                if (this.stabilizationTime.Equals(value))
                {
                    return;
                }

                this.stabilizationTime = value;
                this.OnPropertyChanged(() => this.StabilizationTime);
            }
        }

        /// <summary>Gets or sets the type of the judge.</summary>
        /// <value>The type of the judge.</value>
        public JudgeTypeEnum JudgeType
        {
            get
            {
                return this.judgeType;
            }

            set
            {
                if (this.judgeType == value)
                {
                    return;
                }

                this.judgeType = value;
                this.OnPropertyChanged(() => this.JudgeType);
            }
        }

        /// <summary>Gets or sets the judge time.</summary>
        /// <value>The judge time.</value>
        public int JudgeTime
        {
            get
            {
                return this.judgeTime;
            }

            set
            {
                if (this.judgeTime == value)
                {
                    return;
                }

                this.judgeTime = value;
                this.OnPropertyChanged(() => this.JudgeTime);
            }
        }

        /// <summary>Gets or sets the actuating cycle.</summary>
        /// <value>The actuating cycle.</value>
        public int ActuatingCycle
        {
            get
            {
                return this.actuatingCycle;
            }

            set
            {
                if (this.actuatingCycle == value)
                {
                    return;
                }

                this.actuatingCycle = value;
                this.OnPropertyChanged(() => this.ActuatingCycle);
            }
        }

        /// <summary>Gets or sets the type of the purpose.</summary>
        /// <value>The type of the purpose.</value>
        public PurposeTypeEnum PurposeType
        {
            get
            {
                return this.purposeType;
            }

            set
            {
                if (this.purposeType == value)
                {
                    return;
                }

                this.purposeType = value;
                this.OnPropertyChanged(() => this.PurposeType);
            }
        }

        /// <summary>Gets or sets the input method.</summary>
        /// <value>The input method.</value>
        public InputMethodEnum InputMethod
        {
            get
            {
                return this.inputMethod;
            }

            set
            {
                if (this.inputMethod == value)
                {
                    return;
                }

                this.inputMethod = value;
                this.OnPropertyChanged(() => this.InputMethod);
            }
        }

        /// <summary>Gets or sets the number motion condition.</summary>
        /// <value>The number motion condition.</value>
        public int NumMotionCondition
        {
            get
            {
                return this.numMotionCondition;
            }

            set
            {
                // No range check is done here. SetLoadData is the only place that pulls the value
                // back into the 1..100 range.
                this.numMotionCondition = value;
                this.OnPropertyChanged(() => this.NumMotionCondition);
            }
        }

        /// <summary>Gets or sets Name of the omt file.</summary>
        /// <value>The name of the omt file.</value>
        public string OmtFileName
        {
            get
            {
                return this.omtFileName;
            }

            set
            {
                this.omtFileName = value;
                this.OnPropertyChanged(() => this.OmtFileName);
            }
        }

        /// <summary>Gets the evaluation target identifier.</summary>
        /// <value>The evaluation target identifier.</value>
        private int EvaluationTargetId
        {
            get
            {
                // 0xFE is the channel treated as the evaluation target for the analog sensor.
                // Every other judge target uses 0x1E. Both ids appear in the non-A6 fixed channel
                // list.
                return this.judgeTarget == JudgeTargetEnum.AnalogSensor ? 0xFE : 0x1E;
            }
        }

        /// <summary>Determines whether this instance can use judge target analog sensor.</summary>
        /// <param name="amp">The amp.</param>
        /// <returns>
        ///   <c>true</c> if this instance can use judge target analog sensor; otherwise, <c>false</c>.</returns>
        public static bool CanUseJudgeTargetAnalogSensor(ServoAmp amp)
        {
            // Both conditions must hold: the product number must be an analog type, and the
            // amplifier must not be an A6.
            return SeriesInfo.Instance.IsAnalogTypeServoAmp(amp.ProductNo) == true && amp.IsA6 == false;
        }

        /// <summary>Determines whether this instance can use ai tunig.</summary>
        /// <param name="amp">The amp.</param>
        /// <returns>
        ///   <c>true</c> if this instance can use ai tunig; otherwise, <c>false</c>.</returns>
        public static bool CanUseAiTunig(ServoAmp amp)
        {
            // Position control mode check.
            if (CheckPosMode(amp))
            {
                // The checks run in a fixed order: position, load fluctuation, 2DOF, then RTAT.
                // The first failing check shows its own message and returns, so at most one dialog
                // appears per call.
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Resources.MsgErrorBootAITNotPosCtrl,
                    Application.Current.MainWindow);

                return false;
            }

            // Load fluctuation correction
            if (CheckLoadFluctMode(amp))
            {
                // Load fluctuation correction enabled mode check!!
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Resources.MsgErrorBootAITNotLoadFluctDisable,
                    Application.Current.MainWindow);

                return false;
            }

            // 2DOF mode check.
            if (Check2DFMode(amp))
            {
                // 2DOF mode enabled mode check!!
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Resources.MsgErrorBootAITNot2DF,
                    Application.Current.MainWindow);

                return false;
            }

            // RTAT mode check.
            if (CheckRtatMode(amp))
            {
                // RTAT mode check!!
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Resources.MsgErrorBootAITNotRTAT,
                    Application.Current.MainWindow);

                return false;
            }

            return true;
        }

        /// <summary>Initializes the ait work.</summary>
        /// <param name="amp">The amp.</param>
        /// <returns>True or False</returns>
        public static bool InitAITWork(ServoAmp amp)
        {
            // These are looked up among the display parameters, not the setting parameters. The
            // log text names them 0.02 and 2.00.
            Parameter mdlPar = amp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 2).FirstOrDefault();
            Parameter cmrFil = amp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 2 && x.No == 0).FirstOrDefault();
            if (mdlPar == null || cmrFil == null)
            {
                // If either parameter is missing, nothing is written.
                P7Log.Print(P7LogTypes.Abnormal, "parameter(0.02 or 2.00) not found.", 1);
                return false;
            }

            // Both parameters get 0 written to RAM, in order. If the first write fails, the second
            // is not attempted because of short-circuit evaluation.
            if (!amp.WriteParameterToRAM(mdlPar, 0, true) || !amp.WriteParameterToRAM(cmrFil, 0, true))
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.OK,
                    Resources.MsgErrorWriteParameter,
                    Application.Current.MainWindow);

                return false;
            }

            return true;
        }

        /// <summary>Sets the measurement items.</summary>
        /// <param name="amp">The amp.</param>
        /// <param name="waveGraphItem">The wave graph item.</param>
        public void SetMeasurementItems(ServoAmp amp, ObservableCollection<WaveGraphItem> waveGraphItem)
        {
            // The list is rebuilt from scratch. Main channels (Size other than 1) come first, then
            // digital items (Size 1), whatever order the input uses.
            this.MeasurementItems.Clear();

            // add main channel data
            var measureList = waveGraphItem.Where(x => x.Size != 1).ToList();
            foreach (var item in measureList)
            {
                var name = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, item.Id, amp.Childs[0].SettingParameters, Motor.MotorType.Common);
                this.MeasurementItems.Add(new MeasurementItem(
                    item,
                    name,
                    item.Id == this.EvaluationTargetId));
            }

            // add digital data
            var digitalList = waveGraphItem.Where(x => x.Size == 1).ToList();
            foreach (var item in digitalList)
            {
                var name = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, item.Id, amp.Childs[0].SettingParameters, Motor.MotorType.Common);
                // Digital items are never marked as the evaluation target, even if their Id
                // matches EvaluationTargetId.
                this.MeasurementItems.Add(new MeasurementItem(
                    item,
                    name,
                    false));
            }

            // The full input list goes to the wave-graphic parameter, so its channel setup follows
            // the selection and not just the sorted MeasurementItems.
            this.WaveGraphicParameter.SetMeasurementChannels(waveGraphItem.ToList());
        }

        /// <summary>Sets the load data.</summary>
        /// <param name="amp">The amp.</param>
        /// <param name="loadData">The load data.</param>
        public void SetLoadData(ServoAmp amp, AITuningPreferenceDatas loadData)
        {
            // Assigning the field directly skips the JudgeTarget setter. Loading therefore shows
            // no analog-sensor warning and does not touch the old items, which are rebuilt below
            // anyway.
            this.judgeTarget = loadData.JudgeTarget;
            this.OnPropertyChanged(() => this.JudgeTarget);

            this.EvalDataOffset = loadData.EvalDataOffset;
            this.EvalDataMovingAverageCount = loadData.EvalDataMovingAverageCount;
            this.SensorSetting = loadData.SensorSetting;

            // Judge target value 0 stores the range as a raw integer. Any other target treats it
            // as volts. StabilizationRangeV then also derives the integer range, so a saved 1.5 is
            // restored through the volt conversion rather than truncated.
            if ((int)this.judgeTarget == 0x00)
            {
                this.StabilizationRange = (int)loadData.StabilizationRange;
            }
            else
            {
                this.StabilizationRangeV = loadData.StabilizationRange;
            }

            // The limits are restored after the range, and the range is not clamped to them.
            this.StabilizationRangeMin = loadData.StabilizationRangeMin;
            this.StabilizationRangeMax = loadData.StabilizationRangeMax;
            this.StabilizationTime = loadData.StabilizationTime;
            this.JudgeType = loadData.JudgeType;
            this.JudgeTime = loadData.JudgeTime;
            this.ActuatingCycle = loadData.ActuatingCycle;
            this.PurposeType = loadData.PurposeType;
            this.InputMethod = loadData.InputMethod;
            this.NumMotionCondition = loadData.NumMotionCondition;

            // An out-of-range count is reset to the minimum, not clamped to the nearest limit. For
            // example, 0 and 150 both become 1, while 100 is kept.
            if (this.NumMotionCondition < this.MinimumNumMotionCondition ||
                this.NumMotionCondition > this.MaximumNumMotionCondition)
            {
                this.NumMotionCondition = this.MinimumNumMotionCondition;
            }

            // The .omt7 file is looked up again only for the Locationg purpose. Otherwise
            // OmtFileName keeps its previous value.
            if (this.PurposeType == PurposeTypeEnum.Locationg)
            {
                this.InitOmtFile();
            }

            var motor = amp.Childs[0];

            this.Params.Clear();

            // loop param settings and append params to this.
            var motorParams = PanatermManager.Instance.IsMakerMode
            ? motor.DisplayParameters.Where(x => x.ParameterType == ParameterType.USER || x.ParameterType == ParameterType.SYSTEM)
            : motor.DisplayParameters.Where(x => x.ParameterType == ParameterType.USER);

            foreach (var param in loadData.Params)
            {
                // A saved parameter is dropped when the current motor no longer lists it under
                // this filter, or marks it for manufacturer use.
                var settingParam = motorParams.FirstOrDefault(x => x.Id == param.Id && x.CheckManufacturerUse() == false);
                if (settingParam == null)
                {
                    continue;
                }

                // Parameters with an AITuningType keep the saved tuning data. All others are
                // rebuilt from the motor's current parameter, so their saved range and resolution
                // are not restored.
                bool isAiTuning = settingParam.AITuningType > 0;
                if (isAiTuning == true)
                {
                    this.Params.Add(new ParamTuneSetting(motor, param, isAiTuning));
                }
                else
                {
                    this.Params.Add(new ParamTuneSetting(motor, settingParam, 1));
                }
            }

            // Called only for its writes to RAM. On failure it logs or shows its own dialog, and
            // loading continues.
            InitAITWork(amp);

            this.RunningPatterns.Clear();
            foreach (var pattern in loadData.RunningPatterns)
            {
                this.RunningPatterns.Add(new RunningPattern(pattern));
            }

            // The loaded object replaces the current one, so the sampling settings the constructor
            // copied from the amplifier are replaced too.
            this.WaveGraphicParameter = loadData.WaveGraphicParameter;
            this.MeasurementItems.Clear();
            // Channels and digital data types are resolved against the amplifier's current
            // WaveGraphItems. Ids it does not list are skipped, so the item list can be shorter
            // than the saved channel set.
            foreach (var id in this.WaveGraphicParameter.MeasurementParameter.Channels)
            {
                var item = amp.WaveGraphItems.FirstOrDefault(x => x.Id == id);
                if (item != null)
                {
                    this.MeasurementItems.Add(new MeasurementItem(
                        item,
                        PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, id, amp.Childs[0].SettingParameters, Motor.MotorType.Common),
                        id == this.EvaluationTargetId));
                }
            }

            // Entries equal to 0xFF are skipped before the lookup.
            foreach (var id in this.WaveGraphicParameter.DigitalSignalPackageParameter.DataType.Where(x => x != 0xFF))
            {
                var item = amp.WaveGraphItems.FirstOrDefault(x => x.Id == id);
                if (item != null)
                {
                    this.MeasurementItems.Add(new MeasurementItem(
                        item,
                        PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, id, amp.Childs[0].SettingParameters, Motor.MotorType.Common),
                        false));
                }
            }
        }

        /// <summary>
        /// Saves AI tunig setting file.
        /// </summary>
        /// <param name="fileName">The save file name.</param>
        /// <returns>Result of serialization.</returns>
        public bool SaveAITunigSettingFile(string fileName)
        {
            // This mirrors SetLoadData: each field saved here is read back there under the same
            // name.
            AITuningPreferenceDatas saveData = new AITuningPreferenceDatas()
            {
                WaveGraphicParameter = this.WaveGraphicParameter,
                JudgeTarget = this.JudgeTarget,
                EvalDataOffset = this.EvalDataOffset,
                EvalDataMovingAverageCount = this.EvalDataMovingAverageCount,
                SensorSetting = this.SensorSetting,
                StabilizationRange = (int)this.JudgeTarget == 0x00 ? this.StabilizationRange : this.StabilizationRangeV,
                StabilizationRangeMin = this.StabilizationRangeMin,
                StabilizationRangeMax = this.StabilizationRangeMax,
                StabilizationTime = this.StabilizationTime,
                JudgeType = this.JudgeType,
                JudgeTime = this.JudgeTime,
                ActuatingCycle = this.ActuatingCycle,
                PurposeType = this.PurposeType,
                InputMethod = this.InputMethod,
                NumMotionCondition = this.NumMotionCondition,
                Params = new List<AITuningPreferenceDatas.ParamTuneSettingDatas>(),
                RunningPatterns = new List<AITuningPreferenceDatas.RunningPatternDatas>()
            };

            foreach (var param in this.Params)
            {
                // Each parameter's current value is saved together with its tuning range and
                // flags. On load, the value is restored only for AI-tuning parameters.
                AITuningPreferenceDatas.ParamTuneSettingDatas paramSaveDatas = new AITuningPreferenceDatas.ParamTuneSettingDatas()
                {
                    Id = param.Parameter.Id,
                    Value = param.Parameter.Value,
                    IsAdjustTarget = param.IsAdjustTarget,
                    Resolution = param.Resolution,
                    MinRange = param.MinRange,
                    MaxRange = param.MaxRange,
                    EnableInitialVale = param.EnableInitialVale,
                    IsAiTuning = param.IsAiTuning,
                };

                saveData.Params.Add(paramSaveDatas);
            }

            foreach (var pattern in this.RunningPatterns)
            {
                AITuningPreferenceDatas.RunningPatternDatas runningSaveDatas = new AITuningPreferenceDatas.RunningPatternDatas()
                {
                    No = pattern.No,
                    StartPosition = pattern.StartPosition,
                    StopPosition = pattern.StopPosition,
                    TargetSpeed = pattern.TargetSpeed,
                    SpeedTime = pattern.SpeedTime,
                    WaitTime = pattern.WaitTime,
                    PreSpeed = pattern.PreSpeed,
                    PreSpeedTime = pattern.PreSpeedTime,
                };

                saveData.RunningPatterns.Add(runningSaveDatas);
            }

            // The return value reports the outcome of the JSON write, and this method adds no
            // error handling of its own.
            return JsonHelper.JsonFileDumps<AITuningPreferenceDatas>(saveData, fileName, true);
        }

        /// <summary>Backups the parameter.</summary>
        /// <param name="amp">The amp.</param>
        public void BackupParameter(ServoAmp amp)
        {
            // The previous backup is discarded first, so only the latest snapshot is kept.
            this.BackupParameters.Clear();
            foreach (var param in amp.Childs[0].SettingParameters.Where(p => p.ParameterType == ParameterType.USER))
            {
                // Only top-level (ParentId -1), writable and used USER setting parameters are
                // captured.
                if (param.ParentId == -1 && !param.IsReadOnly && !param.IsObjectReadOnlyAttrib && !param.IsUnuse)
                {
                    this.BackupParameters.Add(new Parameter(param, false, true));
                }
            }
        }

        /// <summary>Recoveries the parameter.</summary>
        /// <param name="amp">The amp.</param>
        /// <returns>The <see cref="SampleProject.Types.Enums.ParameterWriteResult" />.</returns>
        public SampleProject.Types.Enums.ParameterWriteResult RecoveryParameter(ServoAmp amp)
        {
            // A null amplifier yields ErrWriteRAM_All without touching BackupParameters.
            if (amp == null)
            {
                return SampleProject.Types.Enums.ParameterWriteResult.ErrWriteRAM_All;
            }

            // Values are written to RAM only. If BackupParameter has not run, the list is empty.
            return amp.WriteParameters(this.BackupParameters, Types.Enums.WriteMode.RamOnly);
        }

        /// <summary>Initializes the omt file.</summary>
        /// <returns>True or False</returns>
        public bool InitOmtFile()
        {
            try
            {
                // Only the *.omt7 files directly inside the AitunigTemp folder under the app data
                // base path are listed.
                string[] fileName = Directory.GetFiles(Path.Combine(AppPath.Instance.AppDataBasePath, "AitunigTemp"), "*.omt7");

                // エラー時もしくは組み合わせが一意であるもの以外はNoneを設定する
                if (fileName == null || fileName.Length != UInt16.MinValue + 1)
                {
                    // The file name is taken only when exactly one file exists (UInt16.MinValue +
                    // 1 equals 1). Zero files, or two or more, leave NoData and return false.
                    this.OmtFileName = FontIcon.NoData;
                    return false;
                }

                this.OmtFileName = Path.GetFileName(fileName[0]);
            }
            catch
            {
                // Any exception, for example when the folder does not exist, is swallowed and
                // reported as NoData with a false result.
                this.OmtFileName = FontIcon.NoData;
                return false;
            }

            return true;
        }

        /// <summary>
        /// Determines whether [is hide parameters] [the specified identifier].
        /// </summary>
        /// <param name="id">The identifier.</param>
        /// <returns>
        ///   <c>true</c> if [is hide parameters] [the specified identifier]; otherwise, <c>false</c>.</returns>
        internal static bool IsHideParameters(int id)
        {
            // hide parameters
            switch (id)
            {
                // 9Cat. / 27: Full closed control function
                case 27000:
                case 28000:

                // 1000: Simplefied function parameters
                case 1106000:
                case 1107000:
                case 1109000:
                case 1110000:
                case 1111000:
                case 1113000:

                // Amplifier Settings
                case 2052000:
                case 2053000:
                // The ids use the pattern category × 1000 + number, so 2052000 is 2052 followed by
                // 000. Every listed case falls through to this single return true.
                case 2054000: return true;

                default:
                    break;
            }

            return false;
        }

        /// <summary>
        /// Checks the RTAT mode.
        /// </summary>
        /// <param name="amp">The amp.</param>
        /// <returns>Result of RTAT mode.</returns>
        private static bool CheckRtatMode(ServoAmp amp)
        {
            // Returns true when bit 3 of setting parameter 0x06/0x2F is set, for example when the
            // value is 8.
            return BitValueUtility.IsBitStand(amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0x06 && x.No == 0x2F).FirstOrDefault().Value, 3);
        }

        /// <summary>
        /// Checks the position mode.
        /// </summary>
        /// <param name="amp">The amp.</param>
        /// <returns>Result of position mode.</returns>
        private static bool CheckPosMode(ServoAmp amp)
        {
            // Any nonzero value of setting parameter 0x00/0x01 makes this true, which
            // CanUseAiTunig treats as blocking.
            return (amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0x00 && x.No == 0x01).FirstOrDefault().Value != 0x00);
        }

        /// <summary>
        /// Check_2DF mode.
        /// </summary>
        /// <param name="amp">The amp.</param>
        /// <returns>Result of 2DF mode.</returns>
        private static bool Check2DFMode(ServoAmp amp)
        {
            // The result is inverted: it returns true when bit 0 of setting parameter 0x06/0x2F is
            // clear. A value of 0 blocks tuning, while 1 does not.
            return !BitValueUtility.IsBitStand(amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0x06 && x.No == 0x2F).FirstOrDefault().Value, 0);
        }

        /// <summary>
        /// Check_LFMode the specified amp.
        /// </summary>
        /// <param name="amp">The amp.</param>
        /// <returns>Returns the load fluctuation correction mode.</returns>
        private static bool CheckLoadFluctMode(ServoAmp amp)
        {
            Parameter lfEnbParam = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0x06 && x.No == 0x0A).FirstOrDefault();
            Parameter lfFrqParam = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0x06 && x.No == 0x17).FirstOrDefault();

            // 有効な状態か && LFの位相補正ゲインが90%未満
            return BitValueUtility.IsBitStand(lfEnbParam.Value, 1) && lfFrqParam.Value < 90;
        }

        /// <summary>
        /// Initializes the parameter tune settings.
        /// </summary>
        /// <param name="motor">The motor.</param>
        private void InitParamTuneSettings(Motor motor)
        {
            var motorParams = PanatermManager.Instance.IsMakerMode
                ? motor.DisplayParameters.Where(x => x.ParameterType == ParameterType.USER || x.ParameterType == ParameterType.SYSTEM)
                : motor.DisplayParameters.Where(x => x.ParameterType == ParameterType.USER);

            // Only top-level (negative ParentId), enabled parameters that are not for manufacturer
            // use are considered.
            var remainderParams = motorParams.Where(x => x.ParentId < 0 &&
            x.IsEnable &&
            x.CheckManufacturerUse() == false);

            // The input is split by IsHideParameters and the two parts are joined again, so
            // together they hold every remaining parameter. Each ParamTuneSetting is created when
            // the query is enumerated.
            var selectedParams = remainderParams.Where(x => IsHideParameters(x.Id)).Select(param => new ParamTuneSetting(motor, param, 1));
            var nonSelectedParams = remainderParams.Where(x => !IsHideParameters(x.Id)).Select(param => new ParamTuneSetting(motor, param, 1));

            var r1 = selectedParams.Union(nonSelectedParams);

            // The final order is by parameter Id, whatever order the hidden and visible parts were
            // joined in. A new collection replaces the old one.
            this.Params = new ObservableCollection<ParamTuneSetting>(r1.OrderBy(x => x.Parameter.Id));
        }
    }
}
