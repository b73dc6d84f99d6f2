/*
 * Drive recorder version of the wave-graph parameter. It is limited to AnalogMax analog channels
 * and has its own boot parameter, which holds alarm triggers. The sample count depends on how many
 * channels are used. GetMeasurementParameterStr builds the human-readable summary lines for a
 * device found by PIN: sampling, measured items, trigger setup and averaging.
 * GetExistUndefinedAlarms checks the configured trigger alarms against the alarms recorded in the
 * database for a product. The copy constructors rebuild the boot, measurement and digital signal
 * parameters from a source, and measurement parameters are always sized to AnalogMax.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Utility;
using SampleProject.Types.Enums;
using SampleProject.Model.Alarm;
using SampleProject.Model.Managers;

namespace SampleProject.Model.DriveRecorder
{
    public class DriveRecorderWaveGraphicParameter : WaveGraphicParameter
    {
        public const int AnalogMax = 7;

        /// <summary>
        /// Indexed by TrgPosition; the eight entries are the k/8 fractions that TriggerOffset
        /// applies to the record length.
        /// </summary>
        private List<string> displayTriggerRatios = new List<string> { "0", "1/8", "1/4", "3/8", "1/2", "5/8", "3/4", "7/8" };

        public DriveRecorderWaveGraphicBootParameter BootParameter { get; set; } = new DriveRecorderWaveGraphicBootParameter();

        public DriveRecorderWaveGraphicParameter(string productNo)
            : base(productNo)
        {
            InitDriveRecorderMeasurementParameter(productNo);
        }

        public DriveRecorderWaveGraphicParameter(WaveGraphicParameter src) : base(src)
        {
            SamplingCycleMin = src.SamplingCycleMin;
            // When src is a plain WaveGraphicParameter, its boot parameter goes through the
            // base-type copy, so both alarm slots come back empty.
            BootParameter = new DriveRecorderWaveGraphicBootParameter(src.BootParameter);
            MeasurementParameter = new WaveGraphicMeasurementParameter(AnalogMax, src.MeasurementParameter);
            DigitalSignalPackageParameter = new WaveGraphicDigitalSignalPackageParameter(src.DigitalSignalPackageParameter);
            TriggerAveraging = src.TriggerAveraging;
            WaveGraphicParameterName = src.WaveGraphicParameterName;
            SeriesName = src.SeriesName;
        }

        public DriveRecorderWaveGraphicParameter(DriveRecorderWaveGraphicParameter src) : base(src)
        {
            SamplingCycleMin = src.SamplingCycleMin;
            BootParameter = new DriveRecorderWaveGraphicBootParameter(src.BootParameter);
            MeasurementParameter = new WaveGraphicMeasurementParameter(AnalogMax, src.MeasurementParameter);
            DigitalSignalPackageParameter = new WaveGraphicDigitalSignalPackageParameter(src.DigitalSignalPackageParameter);
            TriggerAveraging = src.TriggerAveraging;
            WaveGraphicParameterName = src.WaveGraphicParameterName;
            SeriesName = src.SeriesName;
            // IsEnableDriveRecorder is copied only here; the base-type copy constructor leaves it
            // false.
            if (src != null)
            {
                IsEnableDriveRecorder = src.IsEnableDriveRecorder;
            }
        }

        public bool IsEnableDriveRecorder { get; set; }

        /// <summary>
        /// 1 channel gives 4096 samples, 2 or 3 give 2048, and any other count, including 0, gives
        /// 1024.
        /// </summary>
        public override long SamplingDataNum
        {
            get
            {
                int usedChNum = MeasurementParameter.GetUsedChNum();
                switch (usedChNum)
                {
                    case 1: { return 4096; }
                    case 2:
                    case 3:
                        {
                            return 2048;
                        }
                    default:
                        {
                            return 1024;
                        }
                }
            }
        }

        public override WaveGraphicBootParameter BootParameterForPolymorphism
        {
            get { return BootParameter; }
        }

        public override ObservableCollection<string> GetMeasurementParameterStr(string pin, List<Parameter> parameters)
        {
            ObservableCollection<string> parameterString = new ObservableCollection<string>();
            // An unknown PIN yields an empty collection instead of a partial summary.
            ServoAmp ampInfo = WelvarexManager.Instance.EditDevices.FirstOrDefault(d => d.PIN == pin);
            if (ampInfo == null)
            {
                return parameterString;
            }

            var triggerCombinationList = WelvarexManager.Instance.TriggerCombinationList;
            var triggerFilterList = WelvarexManager.Instance.TriggerFilterList;

            double milliSeconds = NumericUnitConvertHelper.ConvertToMilliFromNano(BootParameter.SamplingCycle);
            // The total time is the per-sample period in milliseconds times GraphSamplingDataNum,
            // shown with two decimals.
            double samplingTime = milliSeconds * GraphSamplingDataNum;

            parameterString.Add(string.Format(Resources.Sampling, milliSeconds, samplingTime.ToString("#.00")));
            parameterString.Add(Resources.MeasureItem);

            List<StringBuilder> builderList = new List<StringBuilder>();
            builderList.Add(new StringBuilder(" "));
            int index = 0;

            List<WaveGraphicData.LightParameter> drivingAmpParameterList = new List<WaveGraphicData.LightParameter>();
            // The presets are chosen from the settings of the device's first child only.
            foreach (Parameter parameter in ampInfo.Childs[0].SettingParameters)
            {
                drivingAmpParameterList.Add(new WaveGraphicData.LightParameter(parameter));
            }

            var selectedPresets = GetSelectedPresetMeasurementList(ampInfo.ProductNo, drivingAmpParameterList,ampInfo.Childs[0].LinearAmpType);
            foreach (var preset in selectedPresets)
            {
                // Wraps the preset names into lines: if adding a name would push the current line
                // past 70 characters, a new line starting with a space is begun. Each name is
                // appended with a leading space.
                if (builderList[index].Length + preset.Length > 70)
                {
                    index++;
                    builderList.Add(new StringBuilder(" "));
                }
                builderList[index].Append(" " + preset);
            }
            foreach (StringBuilder builder in builderList)
            {
                parameterString.Add(builder.ToString());
            }

            // The combination enum's integer value is used directly as an index into the shared
            // display list, so the list order must match the enum.
            string triggerMode = triggerCombinationList[(int)BootParameterForPolymorphism.TrgCombination];
            if (BootParameterForPolymorphism.TrgCombination == TriggerCombination.NONE)
            {
                // トリガなし
                parameterString.Add(Resources.Trigger + triggerMode);
            }
            else
            {
                // The trigger lines are added only when a combination is set. They list position
                // and then, for each of the two triggers, its target name, level, slope and
                // filter.
                var triggerSlopeList = WaveGraphicParameter.GetDisplayTriggerSlopes();

                parameterString.Add(Resources.Trigger + triggerMode + "   " + Resources.TriggerPosition + displayTriggerRatios[(int)BootParameter.TrgPosition]);

                TriggerParameter triggerParam1 = BootParameterForPolymorphism.TriggerParameters[0];
                TriggerParameter triggerParam2 = BootParameterForPolymorphism.TriggerParameters[1];
                
                // The trigger target is matched against the device's wave-graph item Ids. If
                // nothing matches, the display name comes through as null and
                // GetTriggerLevelString receives a null item.
                WaveGraphItem trigger1 = ampInfo.WaveGraphItems.Where(x => x.Id == triggerParam1.TrgTarget).FirstOrDefault();
                WaveGraphItem trigger2 = ampInfo.WaveGraphItems.Where(x => x.Id == triggerParam2.TrgTarget).FirstOrDefault();
                
                parameterString.Add(String.Format(Resources.TriggerFive, new object[] { 1, trigger1?.DisplayName, 
                    GetTriggerLevelString(triggerParam1.TrgLevels,trigger1), triggerSlopeList[(int)triggerParam1.TrgSlope],
                    triggerFilterList[(int)triggerParam1.Filter] }));
                parameterString.Add(String.Format(Resources.TriggerFive, new object[] { 2, trigger2?.DisplayName, 
                    GetTriggerLevelString(triggerParam2.TrgLevels,trigger2), triggerSlopeList[(int)triggerParam2.TrgSlope],
                    triggerFilterList[(int)triggerParam2.Filter] }));
            }
            parameterString.Add(Resources.DataAverage);
            parameterString.Add("  " + (TriggerAveraging ? Resources.Valid : Resources.MsgInvalid));
            return parameterString;
        }

        /// <summary>
        /// Returns the enabled, non-zero trigger alarms whose main/sub/factor triple matches no
        /// alarm stored for productNo. The list is empty when the drive recorder is disabled or
        /// when IsTriggerAll is set, because the individual alarm codes do not apply then.
        /// </summary>
        public List<DriveRecorderWaveGraphicBootParameter.TriggerAlarm> GetExistUndefinedAlarms(string productNo)
        {
            List<DriveRecorderWaveGraphicBootParameter.TriggerAlarm> notDefinedAlarmList = new List<DriveRecorderWaveGraphicBootParameter.TriggerAlarm>();

            if(IsEnableDriveRecorder == false)
            {
                return notDefinedAlarmList;
            }

            if (BootParameter.IsTriggerAll)
            {
                return notDefinedAlarmList;
            }

            List<DeviceNotificationItem> noticeAlarms = WelvarexManager.Instance.GetAlarmsFromDbByProductNo(productNo);

            var triggerAlarms = BootParameter.TriggerAlarms;

            foreach (DriveRecorderWaveGraphicBootParameter.TriggerAlarm triggerAlarm in triggerAlarms)
            {
                if (triggerAlarm.IsEnable == false)
                {
                    continue;
                }
                
                // The same all-zero test as IsAlarmCodeNone; an alarm with no code is skipped
                // rather than reported.
                if (triggerAlarm.AlarmMain == 0 && triggerAlarm.AlarmSub == 0 && triggerAlarm.AlarmFactor == 0)
                {
                    continue;
                }

                if (!noticeAlarms.Any(x => x.AlarmMainNo == triggerAlarm.AlarmMain &&
                                           x.AlarmSubNo == triggerAlarm.AlarmSub &&
                                           x.AlarmSubSubNo == triggerAlarm.AlarmFactor))
                {
                    notDefinedAlarmList.Add(triggerAlarm);
                    continue;
                }
            }

            return notDefinedAlarmList;
        }

        /// <summary>
        /// Replaces the measurement parameter with a fresh one sized to AnalogMax channels.
        /// </summary>
        protected void InitDriveRecorderMeasurementParameter(string productNo)
        {
            MeasurementParameter = new WaveGraphicMeasurementParameter(AnalogMax);
            return;
        }
    }
}
