/*
 * Finds settling intervals in one recorded waveform set. The constructor takes the
 * position-command speed channel and the deviation channel from the given WaveGraphicData, and
 * when requested it also takes one INP bit out of the digital channel. GetStabilizationStartTimes
 * scans the speed samples for the chosen edges and then appends the last sample time.
 * GetStabilizationFinishTimes must run after it, because for each start time it searches forward
 * for the first INP rise or the first drop of the deviation into InPositionRange. Results
 * accumulate in StabilizationStartTimes and StabilizationFinishTimes, and the finish list can hold
 * fewer entries than the start list when no event follows a start.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ConetCommon;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.Logs;
using SampleProject.Utility;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.WaveGraphic;

namespace SampleProject.Model.WaveGraphic
{
    public class SettingStabilizationTime
    {
        /// <summary>
        /// Selects the start rule in GetStabilizationStartTimes: true takes the moment speed leaves
        /// zero, and false takes the moment speed returns to or crosses zero.
        /// </summary>
        private bool useInputMethodStartPosition;

        /// <summary>
        /// These are the DataList keys the Get methods look up. The values 1 and 30 match
        /// ChannelPositionCommandSpeedData and ChannelPositionCommandDeviationData in
        /// WaveGraphicMeasurementParameter.MeasurementParameterId, and the digital key is that
        /// class's DigitalSignal constant (60).
        /// </summary>
        private byte positionCommandSpeedNo = 1;
        private byte positionCommandDeviation16bitDataNo = 5;
        private byte positionCommandDeviation32bitDataNo = 30;
        private int digitalSignNo = WaveGraphicMeasurementParameter.DigitalSignal;

        /// <summary>
        /// Filled once by GetINPSignalData with one 0/1 sample per digital-channel sample, keeping
        /// the original sample times. It stays empty when the INP path is off.
        /// </summary>
        public List<WaveGraphicMeasurementGraphItem.MeasurementData> INPSignalData { get; set; } = new List<WaveGraphicMeasurementGraphItem.MeasurementData>();

        /// <summary>
        /// Both result lists are only appended to and never cleared here, so calling the Get
        /// methods a second time adds duplicate entries.
        /// </summary>
        public List<double> StabilizationStartTimes { get; set; } = new List<double>();

        public List<double> StabilizationFinishTimes { get; set; } = new List<double>();

        public SettingStabilizationTime(WaveGraphicData data, long inPositionRange, bool useINPSignal, int iNPSignalPinNo, bool useInputMethodStartPosition)
        {
            this.SelectedData = data;
            this.InPositionRange = inPositionRange;
            this.UseINPSignal = useINPSignal;
            this.INPSignalPinNo = iNPSignalPinNo;
            this.useInputMethodStartPosition = useInputMethodStartPosition;

            // 位置指令速度データ/位置偏差データ
            this.GetPositionCommandSpeedData();
            // INP data is extracted only when requested, because it reads the digital channel
            // through the dictionary indexer, which throws KeyNotFoundException when that key is
            // absent.
            if (useINPSignal)
            {
                this.GetINPSignalData();
            }
            this.GetPositionCommandDeviationData();
        }

        /// <summary>
        /// 解析対象データ
        /// </summary>
        public WaveGraphicData SelectedData { get; set; }

        /// <summary>
        /// 位置指令速度データ
        /// </summary>
        public List<WaveGraphicMeasurementGraphItem.MeasurementData> PositionCommandSpeedData { get; set; }

        /// <summary>
        /// 位置偏差データ
        /// </summary>
        public List<WaveGraphicMeasurementGraphItem.MeasurementData> PositionCommandDeviationData { get; set; }

        /// <summary>
        /// INPを利用して整定時間を算出を行うか否か
        /// </summary>
        public bool UseINPSignal { get; set; }

        /// <summary>
        /// INPを利用している場合，INP信号No
        /// </summary>
        public int INPSignalPinNo { get; set; }

        /// <summary>
        /// 設定位置整定幅
        /// </summary>
        public long InPositionRange { get; set; }


        /// <summary>
        /// 位置指令速度データを取得する
        /// </summary>
        public bool GetPositionCommandSpeedData()
        {
            // Takes the first DataList entry whose key equals the speed key. If none matches, it
            // returns false and leaves PositionCommandSpeedData null, which later makes both time
            // searches return false.
            foreach (var item in this.SelectedData.DataList)
            {
                if (item.Key == this.positionCommandSpeedNo)
                {
                    this.PositionCommandSpeedData = item.Value;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// INPのデータを取得する
        /// </summary>
        public void GetINPSignalData()
        {
            // 位置整定完了信号が何ビット目に格納されているか
            var index = -1;
            // The position of INPSignalPinNo in the package DataType array is the bit that carries
            // INP in each digital sample. index stays -1 when the pin is not configured in any
            // slot.
            for (int i = 0; i < SelectedData.WaveGraphicParameter.DigitalSignalPackageParameter.DataType.Length; i++)
            {
                if (SelectedData.WaveGraphicParameter.DigitalSignalPackageParameter.DataType[i] == this.INPSignalPinNo)
                {
                    index = i;
                    break;
                }
            }

            foreach (var item in this.SelectedData.DataList[(ushort)this.digitalSignNo])
            {
                // Masks one bit of the sample. For index 3 the mask is 8, so a raw value of 12
                // gives 1 and a raw value of 4 gives 0. With index -1, Math.Pow gives 0.5, which
                // casts to 0, so every sample becomes 0.
                var value = ((int)item.Value & (int)Math.Pow(2, index)) == 0 ? 0 : 1;

                WaveGraphicMeasurementGraphItem.MeasurementData data = new WaveGraphicMeasurementGraphItem.MeasurementData
                {
                    Time = item.Time,
                    Value = value
                };

                INPSignalData.Add(data);
            }
        }

        /// <summary>
        /// 位置偏差データを取得する
        /// </summary>
        public bool GetPositionCommandDeviationData()
        {
            // Either deviation key is accepted, and if both are present the first one met in
            // dictionary enumeration order wins. A false result leaves
            // PositionCommandDeviationData unset.
            foreach (var item in this.SelectedData.DataList)
            {
                if (item.Key == this.positionCommandDeviation16bitDataNo || 
                    item.Key == this.positionCommandDeviation32bitDataNo)
                {
                    this.PositionCommandDeviationData = item.Value;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// 整定開始時刻を取得する
        /// </summary>
        /// <returns></returns>
        public bool GetStabilizationStartTimes()
        {
            // Without speed samples there are no edges to find, so returning false leaves
            // StabilizationStartTimes untouched.
            if (this.PositionCommandSpeedData == null)
            {
                return false;
            }

            // 起動点を開始点として扱う
            if (this.useInputMethodStartPosition)
            {
                // Each pair (i, i+1) is compared and the later sample's time is recorded. For
                // example, speeds 0, 0, 5, 5, 0 give one start at the time of the third sample,
                // and a move in the negative direction (0 then -5) is detected the same way.
                for (int i = 0; i < this.PositionCommandSpeedData.Count - 1; i++)
                {
                    if (this.PositionCommandSpeedData[i].Value == 0 && this.PositionCommandSpeedData[i + 1].Value > 0)
                    {
                        // 指令速度が０から正の値に変更された瞬間を開始時刻とする
                        this.StabilizationStartTimes.Add(this.PositionCommandSpeedData[i + 1].Time);
                    }
                    else if (this.PositionCommandSpeedData[i].Value == 0 && this.PositionCommandSpeedData[i + 1].Value < 0)
                    {
                        // 指令速度が０から負の値に変更された瞬間を開始時刻とする
                        this.StabilizationStartTimes.Add(this.PositionCommandSpeedData[i + 1].Time);
                    }
                }
            }
            else
            {
                // A pair counts when speed goes from a positive value to zero or below, or from a
                // negative value to zero or above, so a direct sign flip such as 5 then -3 also
                // records a start. With speeds 0, 5, 5, 0 the start is the time of the last
                // sample.
                for (int i = 0; i < this.PositionCommandSpeedData.Count - 1; i++)
                {
                    if (this.PositionCommandSpeedData[i].Value > 0 &&
                        this.PositionCommandSpeedData[i + 1].Value <= 0)
                    {
                        // 指令速度が正の値から０に変更された瞬間を開始時刻とする
                        this.StabilizationStartTimes.Add(this.PositionCommandSpeedData[i + 1].Time);
                    }
                    else if (this.PositionCommandSpeedData[i].Value < 0 &&
                        this.PositionCommandSpeedData[i + 1].Value >= 0)
                    {
                        // 指令速度が負の値から０に変更された瞬間を開始時刻とする
                        this.StabilizationStartTimes.Add(this.PositionCommandSpeedData[i + 1].Time);
                    }
                }

            }
            

            // 最後の開始時刻は測定終了時刻を設定する
            this.StabilizationStartTimes.Add(this.PositionCommandSpeedData.Last().Time);

            return true;
        }

        /// <summary>
        /// 整定終了時刻を取得する
        /// </summary>
        /// <returns></returns>
        public bool GetStabilizationFinishTimes()
        {
            // Start times must already have been collected by GetStabilizationStartTimes. An empty
            // start list is not rejected and simply yields no finish times.
            if (this.PositionCommandSpeedData == null)
            {
                return false;
            }
            if (this.StabilizationStartTimes == null)
            {
                return false;
            }

            // Each start time gets at most one finish time, the first qualifying event after it. A
            // start with no later event adds nothing, so the two lists are not aligned by index.
            if (this.UseINPSignal)
            {
                // INP信号より取得
                foreach (var stabilizationStartTime in this.StabilizationStartTimes)
                {
                    for (int i = 0; i < this.INPSignalData.Count - 1; i++)
                    {
                        // A pair is considered once its later sample is at or after the start
                        // time, so a 0-to-1 rise whose 1 lands exactly on the start time is
                        // accepted.
                        if (this.INPSignalData[i + 1].Time >= stabilizationStartTime)
                        {
                            // 位置整定信号（INP）が0から1に変更された瞬間は整定終了時刻と判断する
                            if (this.INPSignalData[i].Value == 0 && this.INPSignalData[i + 1].Value > 0)
                            {
                                this.StabilizationFinishTimes.Add(this.INPSignalData[i + 1].Time);
                                break;
                            }
                        }

                    }
                }
            }
            else
            {
                // 位置偏差のしきい値判定より取得
                var deviation = this.CreatePositionCommandDeviationDataForStabilizationFinishTimesCaluculation();
                // Unlike the INP loop, here the earlier sample of the pair must itself be at or
                // after the start time.
                foreach (var stabilizationStartTime in this.StabilizationStartTimes)
                {
                    for (int i = 0; i < deviation.Count - 1; i++)
                    {
                        if (deviation[i].Time >= stabilizationStartTime)
                        {
                            // 位置決め完了偏差（片側）を超えた状態から偏差が当該設定値以下になる瞬間
                            var posCommandDev0 = Math.Abs(deviation[i].Value);
                            var posCommandDev1 = Math.Abs(deviation[i + 1].Value);
                            // The deviation must be outside the range first and inside or on it at
                            // the next sample. With InPositionRange 10, absolute deviations 15
                            // then 8 record the time of the 8 sample, while 8 then 6 records
                            // nothing because the deviation was already inside.
                            if (posCommandDev0 > this.InPositionRange && posCommandDev1 <= this.InPositionRange)
                            {
                                // 位置決め完了偏差（片側）を超えた状態から偏差が当該設定値以下になる瞬間を整定終了時刻と判断する
                                this.StabilizationFinishTimes.Add(deviation[i + 1].Time);
                                break;
                            }
                        }

                    }
                }
            }

            return true;
        }

        /// <summary>
        /// 計算用に絶対値に変換した位置偏差データを生成する
        /// </summary>
        private List<WaveGraphicMeasurementGraphItem.MeasurementData> CreatePositionCommandDeviationDataForStabilizationFinishTimesCaluculation()
        {
            // Builds a list of non-negative values: positive samples are added as they are, and
            // zero or negative samples are added as new entries with the sign flipped, so -12
            // becomes 12 at the same time. PositionCommandDeviationData must be set before this
            // runs.
            var result = new List<WaveGraphicMeasurementGraphItem.MeasurementData>();

            for (int i = 0; i < this.PositionCommandDeviationData.Count; i++)
            {
                if (this.PositionCommandDeviationData[i].Value > 0)
                {
                    result.Add(this.PositionCommandDeviationData[i]);
                }
                else
                {
                    var tmp = new WaveGraphicMeasurementGraphItem.MeasurementData
                    {
                        Value = this.PositionCommandDeviationData[i].Value * -1,
                        Time = this.PositionCommandDeviationData[i].Time
                    };
                    result.Add(tmp);
                }
            }

            return result;
        }
    }
}
