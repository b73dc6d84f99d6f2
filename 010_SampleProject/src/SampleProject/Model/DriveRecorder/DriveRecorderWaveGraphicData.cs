/*
 * Wave-graph data for one drive recorder history entry, paired with a drive recorder parameter
 * built from the amplifier's product id. The constructor records whether the data came from a file
 * or an amplifier, the history name and number, and the raw timestamp. TriggerOffset works out how
 * far into the record the trigger point lies. AmpMeasurementTime subtracts that offset from the
 * timestamp, and UpdateMeasurementTimeByAmpMeasurementTime turns the result into the displayed
 * measurement time.
 */
using System;
using System.Linq;
using SampleProject.Model.WaveGraphic;
using SampleProject.Utility;
using SampleProject.ViewModel.WaveGraphic;

namespace SampleProject.Model.DriveRecorder
{
    public class DriveRecorderWaveGraphicData : WaveGraphicData
    {
        public DriveRecorderWaveGraphicData(DataType type, int index, string ampOrFileName, DateTime time, ulong timeStamp, string productId, string historyName,
            int sequenceNo = 0, bool isAlarmTrigger = false, int historyNo = 0, bool isEnableDriveRecorder = true)
            : base(type, index, ampOrFileName, time, timeStamp, productId, sequenceNo)
        {
            // Only measurement data keeps the caller's index; every other data type is fixed at 1.
            Index = type == DataType.Measurement ? index : 1;
            Type = type;
            if (Type == DataType.File)
            {
                FileName = ampOrFileName;
            }
            else
            {
                AmpName = ampOrFileName;
            }
            AmpProductId = productId;
            AmpSequenceNo = sequenceNo;
            SetMeasurementTime(time);
            IsSaved = false;
            TimeStamp = timeStamp;

            IsAlarmTrigger = isAlarmTrigger;

            DisplayName = historyName;
            HistoryNo = historyNo;

            WaveGraphicParameter = new DriveRecorderWaveGraphicParameter(productId);
            WaveGraphicParameter.IsEnableDriveRecorder = isEnableDriveRecorder;
        }

        public DriveRecorderWaveGraphicParameter WaveGraphicParameter { get; set; }

        public string DisplayName { get; private set; }
        public bool IsAlarmTrigger { get; private set; }
        public int HistoryNo { get; private set; }

        public override WaveGraphicParameter WaveGraphicParameterForPolymorphism
        {
            get { return WaveGraphicParameter; }
        }

        /// <summary>
        /// The offset is a fraction of the record length: SamplingCycle × (sample count − 1) ×
        /// TrgPosition / 8. Only the first data list's count is used. Example: SamplingCycle 1000,
        /// 1024 samples, TrgPosition 2 gives 1000 × 1023 × 2 / 8 = 255750. It is 0 when the trigger
        /// combination is 0 or there is no data.
        /// </summary>
        public override double TriggerOffset
        {
            get
            {
                if (WaveGraphicParameter.BootParameter.TrgCombination == 0)
                {
                    return 0.0;
                }
                var measurementDataList = DataList.Values.FirstOrDefault();
                if (measurementDataList == null)
                {
                    return 0.0;
                }
                return (double)WaveGraphicParameter.BootParameter.SamplingCycle *
                    (double)(measurementDataList.Count - 1) * (byte)WaveGraphicParameter.BootParameter.TrgPosition / 8.0;
            }
        }

        /// <summary>
        /// A timestamp of 0 means there is none and yields 0. Otherwise the offset is rounded up
        /// before it is subtracted, so 255750.5 removes 255751.
        /// </summary>
        public override ulong AmpMeasurementTime
        {
            get
            {
                if (TimeStamp != 0)
                {
                    return TimeStamp - (ulong)Math.Ceiling(TriggerOffset);
                }

                return 0;
            }
        }

        /// <summary>
        /// Does nothing without a timestamp, which keeps the measurement time set in the
        /// constructor.
        /// </summary>
        public void UpdateMeasurementTimeByAmpMeasurementTime()
        {
            if (TimeStamp == 0)
            {
                return;
            }
            DateTime dt = DateTimeHelper.ConvertTimeStampA7FormatToDateTime(AmpMeasurementTime);
            SetMeasurementTime(dt);
        }

    }
}
