/*
 * A drive recorder that does nothing, for devices without one. It keeps the caller's accessor
 * delegates, but only InitDriveRecorderData uses one: it reads the current product number and
 * builds a drive recorder parameter with the given minimum sampling cycle. Until that call
 * WaveGraphicParameter stays null. Every other member returns an empty collection,
 * ParameterWriteResult.Ok or false without touching a device, so callers can treat it like a real
 * recorder.
 */
using SampleProject.Drivers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;

namespace SampleProject.Model.DriveRecorder
{
    public class NullDriveRecorder : IDriveRecorder
    {
        private Func<ICom> getCom;
        private Func<string> getProductNo;
        private Func<int> getSequenceNo;
        private Func<string> getDisplayName;

        public List<DriveRecorderHistoryInfo> DriveRecorderHistoryInfoList { get; set; } = new List<DriveRecorderHistoryInfo>();

        /// <summary>
        /// The delegates are stored rather than their values, so each call reads the current value
        /// at that moment.
        /// </summary>
        public NullDriveRecorder(Func<ICom> getComFunc, Func<string> productNoFunc, Func<int> sequenceNoNoFunc,Func<string> displayNameFunc)
        {
            getCom = getComFunc;
            getProductNo = productNoFunc;
            getSequenceNo = sequenceNoNoFunc;
            getDisplayName = displayNameFunc;
        }

        public DriveRecorderWaveGraphicParameter WaveGraphicParameter { get; set; }

        public void InitDriveRecorderData(long samplingCycleMin,List<Parameter> parameters)
        {
            WaveGraphicParameter = new DriveRecorderWaveGraphicParameter(getProductNo());
            WaveGraphicParameter.SamplingCycleMin = samplingCycleMin;
            return;
        }
        public void UpdateDriveRecorderParameters(List<Parameter> parameters)
        {
        }

        public void UpdateParameters(List<Parameter> parameters)
        {
        }

        public Dictionary<int, long> GetDriveRecorderParameter()
        {
            return new Dictionary<int, long>();
        }

        public void CopyConditionFromWaveGraphic(WaveGraphicParameter source)
        {
        }

        public ParameterWriteResult WriteParameters(List<Parameter> parameters)
        {
            // Reports success without writing anything, so a save that includes this recorder does
            // not fail.
            return ParameterWriteResult.Ok;
        }

        public List<string> CreateDriveRecorderOtherSettingInfo()
        {
            return new List<string>();
        }

        public bool IsChangeTriggerConfitions(List<Parameter> displayParams)
        {
            return false;
        }

        /// <summary>
        /// Always false, so alarm trigger setup is never offered for this recorder.
        /// </summary>
        public bool IsEnableSetTriggerAlarm()
        {
            return false;
        }
    }
}
