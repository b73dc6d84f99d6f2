/*
 * Holds the settings and per-bin result arrays of one frequency-response measurement and turns
 * them into two current-loop gains. The caller sets the carrier with SetCarrierFrequency, which
 * also fixes SamplingRate, then allocates the arrays with DataInit and selects coefficients with
 * SetFFTGainConf. Once DiffAmplitude, DiffPhase and OriginalOutput hold data, SetSmoothing and
 * FrequencyCalc may be applied before FFTMeasure. The coefficient fields are shared state:
 * FFTMeasure reads whatever the setters last stored. The carrier index and sampling cycle must be
 * set before SetFFTGainConf, because its delay and coefficient choices read them.
 */
using System;
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    public class FFTParameter
    {
        /// <summary>
        /// The last three members are aliases: Requested, Compleated and Aborted have the same
        /// values as DataGet, Success and Error, so comparisons cannot tell them apart.
        /// </summary>
        public enum Status
        {
            PrevFFT,
            DataGet,
            Sampling,
            Success,
            Error,
            Requested = DataGet,
            Compleated = Success,
            Aborted = Error
        }
        public int Amplitude { get; set; } = 30;
        public int DataNum { get; set; } = 4096;
        public int MeasurementModes { get; } = 3;
        public List<FFTData> FFTdatas { get; set; } = new List<FFTData>();
        /// <summary>
        /// Starts at Error, so a new instance reports Error until something assigns it.
        /// </summary>
        public Status NowStatus { get; set; } = Status.Error;

        public int Offset { get; set; }
        public int SamplingRate { get; set; }
        public int PNvoltage { get; set; }
        public double[] OriginalOutput { get; set; }
        public double[] DiffAmplitude { get; set; }
        public double[] DiffPhase { get; set; }
        public byte ErrorCode { get; set; }

        private double smpCurlpCoef;
        private double curPropCoef;
        private double curInteCoef;
        private double inVoltageCoef;
        private int magnificationCurRspGain;
        private double magnificationGainCoef;
        /// <summary>
        /// -1 marks the cycle as not yet set, and DataInit replaces it. GetFreq divides by this
        /// value, so frequencies come out negative until then.
        /// </summary>
        private double samplingCycle = -1;
        private double delayTime;
        /// <summary>
        /// -1 matches none of the cases 0 to 3, so every switch on it takes its default branch
        /// until SetCarrierFrequency runs.
        /// </summary>
        private long carrierFrequency = -1;

        public void InitFftData()
        {
            FFTdatas.Clear();
        }
        public void DataInit(double samplingCycleValue)
        {
            // Reallocates all three arrays at the current DataNum and discards earlier results.
            // DataNum must therefore be set before this call and kept afterwards, because every
            // loop in the class indexes up to DataNum - 1.
            OriginalOutput = new double[DataNum];
            DiffAmplitude = new double[DataNum];
            DiffPhase = new double[DataNum];
            samplingCycle = samplingCycleValue;
        }
        public int GetPwmMax()
        {
            // An unset carrier (-1) and any index above 3 fall to the default, which returns the
            // same value as cases 0 and 1.
            switch (carrierFrequency)
            {
                case 0: return 1666;//20kHz
                case 1: return 1666;//20kHz
                case 2: return 1250;//16kHz
                case 3: return 833;//10kHz
                default: return 1666;
            }
        }
        /// <summary>
        /// Bits of inVoltage select the voltage, delay and gain tables. The carrier index and
        /// samplingCycle must already be set, because the delay and coefficient tables read them.
        /// </summary>
        public void SetFFTGainConf(long inVoltage)
        {
            SetDelayPhaseCoef(inVoltage);
            //サンプリング係数
            SetSmpCalcCoef();
            //電圧係数
            SetVoltageCoef(inVoltage);
            //増幅率
            SetGainMagnification(inVoltage);
        }
        public void SetCarrierFrequency(long carrierFrequencyValue)
        {
            carrierFrequency = carrierFrequencyValue;
            // Keeps SamplingRate in step with the carrier. Every frequency in this class is
            // divided by SamplingRate + 1.
            SetSamplingRate();
        }
        public void SetInputOutputData(int index, double iData, double oData)
        {
            // Indexes the list directly, so the list must already hold an entry at index. An
            // out-of-range index throws.
            FFTdatas[index].Input = iData;
            FFTdatas[index].Output = oData;
        }
        /// <summary>
        /// Trimmed moving average with sNum neighbours on each side: the highest and lowest values
        /// in each window are dropped and the remaining 2*sNum - 1 are averaged. Example with sNum
        /// = 1: the window 2, 9, 4 sums to 15; minus 9 and 2 leaves 4; divided by 1 gives 4, the
        /// median. Always returns true.
        /// </summary>
        public bool SetSmoothing(int sNum)
        {
            double ampSum = 0;
            double phaSum = 0;
            // The windows read these padded copies while the original arrays are overwritten in
            // place, so each window sees only unsmoothed values.
            double[] tmpAmp = new double[DataNum + sNum * 2];
            double[] tmpPha = new double[DataNum + sNum * 2];

            int i = 0, j = 0;
            for (i = 0; i < DataNum; i++)
            {
                tmpAmp[sNum + i] = DiffAmplitude[i];
                tmpPha[sNum + i] = DiffPhase[i];
            }
            // Pads both ends with sNum copies of the edge sample so that edge windows stay
            // full-size. For DataNum 4096 and sNum 2, slots 0 and 1 hold element 0, and slots 4098
            // and 4099 hold element 4095.
            for (i = 0; i < sNum; i++)
            {
                tmpAmp[i] = DiffAmplitude[0];
                tmpPha[i] = DiffPhase[0];
                tmpAmp[DataNum - 1 + sNum * 2 - i] = DiffAmplitude[DataNum - 1];
                tmpPha[DataNum - 1 + sNum * 2 - i] = DiffPhase[DataNum - 1];
            }
            for (i = sNum; i < DataNum + sNum; i++)
            {
                // Max and min start at the centre value. The window includes the centre, so they
                // end as the window extremes.
                double ampMax = tmpAmp[i];
                double ampMin = tmpAmp[i];
                double phaMax = tmpPha[i];
                double phaMin = tmpPha[i];

                //左右ｎデータ計算
                for (j = i - sNum; j <= i + sNum; j++)
                {
                    if (ampMax < tmpAmp[j]) { ampMax = tmpAmp[j]; }
                    if (ampMin > tmpAmp[j]) { ampMin = tmpAmp[j]; }
                    if (phaMax < tmpPha[j]) { phaMax = tmpPha[j]; }
                    if (phaMin > tmpPha[j]) { phaMin = tmpPha[j]; }
                    ampSum += tmpAmp[j];
                    phaSum += tmpPha[j];
                }
                // Only one instance of the maximum and one of the minimum is removed, even when
                // several samples tie.
                DiffAmplitude[i - sNum] = (ampSum - ampMax - ampMin) / ((sNum * 2 + 1) - 2);
                DiffPhase[i - sNum] = (phaSum - phaMax - phaMin) / ((sNum * 2 + 1) - 2);
                ampSum = 0;
                phaSum = 0;
            }
            return true;
        }

        /// <summary>
        /// The added term reduces to 360 * i / DataNum degrees: GetFreq(i) is i / (samplingCycle *
        /// DataNum), and the SamplingRate + 1 factors cancel. With DataNum 4096, bin 1024 gains 90
        /// degrees. The shift is independent of samplingCycle and SamplingRate as long as
        /// samplingCycle is non-zero.
        /// </summary>
        public void FrequencyCalc()
        {
            int i = 0;
            for (i = 0; i < DataNum; i++)
            {
                DiffPhase[i] = DiffPhase[i] + ((GetFreq(i) / (SamplingRate + 1)) * 360 / (1 / samplingCycle / (SamplingRate + 1)));
            }
        }

        /// <summary>
        /// Converts a bin index to a frequency with a bin spacing of 1 / (samplingCycle * DataNum).
        /// Callers divide the result further by SamplingRate + 1.
        /// </summary>
        private double GetFreq(int value)
        {
            return (value / samplingCycle) / DataNum;
        }
        /// <summary>
        /// Mask 1536 (1024 + 512) is tested before mask 1280 (1024 + 256), so a value with all
        /// three bits set takes the first branch. In every table entry magnificationCurRspGain is
        /// exactly 100 times magnificationGainCoef.
        /// </summary>
        private void SetGainMagnification(long inVoltage)
        {
            //ユーザ測定のP,PN
            if ((inVoltage & 1536) == 1536)
            {
                switch(carrierFrequency)
                {
                    case 0: //20kHz_P
                        magnificationGainCoef = 0.3; magnificationCurRspGain = 30;
                        break;
                    case 1: //20kHz_PN
                        magnificationGainCoef = 0.6; magnificationCurRspGain = 60;
                        break;
                    case 2: //16kHz
                        magnificationGainCoef = 0.55; magnificationCurRspGain = 55;
                        break;
                    case 3: //10kHz
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                    default:
                        magnificationGainCoef = 0.6; magnificationCurRspGain = 60;
                        break;
                }
            }
            //実測P,PN
            else if ((inVoltage & 1280) == 1280)
            {
                switch (carrierFrequency)
                {
                    case 0: //20kHz_P
                        magnificationGainCoef = 0.3; magnificationCurRspGain = 30;
                        break;
                    case 1: //20kHz_PN
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                    case 2: //16kHz
                        magnificationGainCoef = 0.3; magnificationCurRspGain = 30;
                        break;
                    case 3: //10kHz
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                    default:
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                }
            }
            //ユーザ測定のF/B
            else
            {
                // Any inVoltage that has neither both mask-1536 bits nor both mask-1280 bits ends
                // here, including zero.
                switch (carrierFrequency)
                {
                    case 0: //20kHz_P
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                    case 1: //20kHz_PN
                        magnificationGainCoef = 0.8; magnificationCurRspGain = 80;
                        break;
                    case 2: //16kHz
                        magnificationGainCoef = 0.55; magnificationCurRspGain = 55;
                        break;
                    case 3: //10kHz
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                    default:
                        magnificationGainCoef = 0.4; magnificationCurRspGain = 40;
                        break;
                }
            }
        }
        /// <summary>
        /// The order matters: 1536 and 1280 both contain 1024, and 768 contains 256, so testing a
        /// narrower mask first would change which coefficient wins. If no mask matches,
        /// inVoltageCoef keeps its earlier value (0 on a new instance), and FFTMeasure divides both
        /// gains by it.
        /// </summary>
        private void SetVoltageCoef(long inVoltage)
        {
            if ((inVoltage & 1536) == 1536)
            {
                inVoltageCoef = 48;
            }
            else if ((inVoltage & 1280) == 1280)
            {
                inVoltageCoef = 24;
            }
            else if ((inVoltage & 1024) == 1024)
            {
                inVoltageCoef = 566;
            }
            else if ((inVoltage & 768) == 768)
            {
                inVoltageCoef = 282;
            }
            else if ((inVoltage & 256) == 256)
            {
                inVoltageCoef = 141;
            }
        }
        /// <summary>
        /// delayTime is a multiple of samplingCycle. FFTMeasure turns it into a linear phase
        /// correction, so a zero delay disables the correction. samplingCycle must be set by
        /// DataInit first, or the delay becomes a multiple of -1.
        /// </summary>
        private void SetDelayPhaseCoef(long inVoltage)
        {
            if ((inVoltage & 1536) == 1536 || (inVoltage & 1280) == 1280)
            {
                delayTime = 0;
            }
            else 
            {
                switch(carrierFrequency)
                {
                    case 0:
                        delayTime = (samplingCycle) * 1;
                        break;
                    case 1:
                        delayTime = (samplingCycle) * 2;
                        break;
                    case 2:
                        delayTime = (samplingCycle) * 2.5;
                        break;
                    case 3:
                        delayTime = (samplingCycle) * 0;
                        break;
                    default:
                        delayTime = (samplingCycle) * 1;
                        break;
                }
            }
        }
        /// <summary>
        /// Reads parameter (9, 0) from the amplifier's parameter table. FFTMeasure chooses its
        /// formula by the same value 3. smpCurlpCoef is set only in the non-3 branch, matching
        /// FFTMeasure, which uses it only there.
        /// </summary>
        private void SetSmpCalcCoef()
        {
            long currentLoopSystem = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 0).DisplayValue;

            if (currentLoopSystem == 3)
            {
                //16k
                if (carrierFrequency == 2)
                {
                    curPropCoef = 3.573999856598675e-05;
                    curInteCoef = 2.927999958046712e-05;
                }
                else
                {
                    curPropCoef = 3.5730001400224864e-05;
                    curInteCoef = 2.9270000595715828e-05;
                }
            }
            else
            {
                curPropCoef = 7.578999793622643e-05;
                curInteCoef = 0.8084790110588074;
                switch(carrierFrequency)
                {
                    case 0:
                        smpCurlpCoef = 8.328750118380412e-05;
                        break;
                    case 1:
                        smpCurlpCoef = 4.164375059190206e-05;
                        break;
                    case 2:
                        smpCurlpCoef = 6.248750287340954e-05;
                        break;
                    default:
                        smpCurlpCoef = 8.328750118380412e-05;
                        break;
                }
            }
        }
        /// <summary>
        /// SamplingRate is used only as SamplingRate + 1, a divisor on frequencies. Carrier 0 gives
        /// 3, so frequencies are divided by 4; carrier 3 gives 0 and leaves them unchanged.
        /// </summary>
        private void SetSamplingRate()
        {
            switch (carrierFrequency)
            {
                case 0: 
                    SamplingRate = 3;
                    break;
                case 1:
                    SamplingRate = 1; 
                    break;
                case 2: 
                    SamplingRate = 1;
                    break;
                case 3: 
                    SamplingRate = 0; 
                    break;
                default: 
                    SamplingRate = 3;
                    break;
            }
        }
        /// <summary>
        /// Finds the first bin whose delay-corrected phase reaches -45 degrees, then derives
        /// proportional and integral gains from that bin's frequency and amplitude. If no bin
        /// crosses, it returns true and leaves both ref outputs untouched. If OriginalOutput is
        /// mostly near zero, it sets both to 0 and returns false; otherwise it returns true with
        /// the computed gains. It may lower magnificationCurRspGain, which stays lowered until
        /// SetFFTGainConf runs again.
        /// </summary>
        public bool FFTMeasure(ref double curPropGain, ref double curInteGain)
        {
            int i = 0;
            double firstpha = DiffPhase[1];
            double delaypha = 0;
            double[] pha = new double[DataNum];

            double geinCaluVal = 0;
            double pn = 0;
            ParametersConfig currentLoop = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 0);

            // Starts at bin 1, skipping the zero-frequency bin, so pha[0] is never filled.
            for (i = 1; i < DataNum; i++)
            {
                // Subtracting this negative term adds GetFreq(i) / (SamplingRate + 1) * delayTime
                // * 360 degrees, cancelling the phase lag of a delay of delayTime.
                delaypha = -(GetFreq(i) / (SamplingRate + 1)) * delayTime * 360;
                pha[i] = DiffPhase[i] - delaypha;

                // geinCaluVal stays 0 until the first crossing, and a crossing frequency is
                // positive when samplingCycle is positive. This test therefore records only the
                // first bin at or below -45 degrees; later bins still run but change nothing.
                if (Math.Abs(Math.Round(geinCaluVal, 5, MidpointRounding.AwayFromZero)) <= 0.00001
                    && pha[i] <= -45)
                {
                    geinCaluVal = GetFreq(i) / (SamplingRate + 1);
                    pn = i;
                }
            }

            // pn stays 0 when nothing crossed, and GetFreq(0) is 0, so the whole gain block is
            // skipped.
            if (Math.Abs(Math.Round(GetFreq((int)pn), 5, MidpointRounding.AwayFromZero)) > 0.00001)
            {
                double curInteRankDamp = 0;
                // kz is the reciprocal of the angular frequency 2π f, where f has already been
                // divided by SamplingRate + 1.
                double kz = 1.0 / (6.283185308 * GetFreq((int)pn) / (SamplingRate + 1));
                double flow = 0;
                double curPropGainCaluValue = 0;
                // Converts the amplitude in decibels, raised by 3, to a linear reciprocal: a
                // DiffAmplitude of 17 gives 10^(20/20) = 10, so flow = 0.1.
                flow = 1 / Math.Pow(10, (DiffAmplitude[(int)pn] + 3) / 20);
                curInteRankDamp = flow;
                curPropGainCaluValue = kz * flow * 1000;

                double curPropGainCaluVal = 0; double curInteGainCaluVal = 0;
                double speedGain = 0;
                // Parameter (9, 6) is divided by 10 to get speedGain.
                speedGain = MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetParameter(9, 6).DisplayValue / 10.0;
                if (currentLoop.DisplayValue == 3)
                {
                    curPropGainCaluVal = curPropCoef * 1000 * curPropGainCaluValue * 100 * 100 * speedGain * 10;
                    curInteGainCaluVal = curInteCoef * 1000 * curInteRankDamp * 100 * 100 * speedGain * 10;
                }
                else
                {
                    curPropGainCaluVal = curPropCoef * 1000 * curPropGainCaluValue * 100 * 100 * speedGain * 10;
                    // In the non-3 case the integral gain carries the extra smpCurlpCoef and 1.732
                    // factors.
                    curInteGainCaluVal = curInteCoef * 1000 * curInteRankDamp * 100 * 100 * speedGain * 10 * smpCurlpCoef * 1.732f;
                }

                //float型をint型で計算したため、精度悪化のため倍精度で計算させる
                int curPropGainCalu = 0;
                int curInteGainCalu = 0;
                // Each gain is divided by the voltage coefficient and floored to int, then scaled
                // by magnificationGainCoef and floored again. Only the upper bound 32767, the
                // largest 16-bit signed value, is enforced.
                curPropGainCalu = (int)(Math.Floor(curPropGainCaluVal / inVoltageCoef));
                curInteGainCalu = (int)(Math.Floor(curInteGainCaluVal / inVoltageCoef));

                int curPropGainCaluMag = 0;
                int curInteGainCaluMag = 0;
                curPropGainCaluMag = (int)Math.Floor(curPropGainCalu * magnificationGainCoef);
                curInteGainCaluMag = (int)Math.Floor(curInteGainCalu * magnificationGainCoef);
                //補正
                if (curPropGainCaluMag > 32767) { curPropGainCaluMag = 32767; }
                if (curInteGainCaluMag > 32767) { curInteGainCaluMag = 32767; }

                //飽和チェック
                int tmpPNvoltage = (int)Math.Floor(PNvoltage / (1.5));
                int tmpSatu = 0;
                double calcRatio = 1000.0 / (2.0 * Math.PI * (double)magnificationCurRspGain * 10.0);

                if (currentLoop.DisplayValue == 3)
                {
                    tmpSatu = (int)Math.Floor(curPropGainCaluValue / 1000 / (calcRatio / 1000) * speedGain);
                }
                else
                {
                    tmpSatu = (int)Math.Floor(curPropGainCaluValue / 1000 / (calcRatio / 1000) * (speedGain * Math.Sqrt(2)));
                }

                // When the estimate exceeds the limit, magnificationCurRspGain shrinks by the
                // ratio: a gain of 60 with tmpSatu 300 and tmpPNvoltage 200 gives floor(60 / 1.5)
                // = 40. Both gains are then recomputed from the unscaled values with integer
                // division by 100. If tmpPNvoltage is 0, the ratio is infinite, the quotient is 0,
                // and the floor of 1 applies.
                if (tmpPNvoltage < tmpSatu)
                {
                    int geinCalMag = 0;
                    geinCalMag = (int)Math.Floor(magnificationCurRspGain / ((double)tmpSatu / (double)tmpPNvoltage));
                    if (geinCalMag < 1) { geinCalMag = 1; }
                    magnificationCurRspGain = geinCalMag;
                    curPropGainCaluMag = curPropGainCalu * magnificationCurRspGain / 100;
                    curInteGainCaluMag = curInteGainCalu * magnificationCurRspGain / 100;
                }
                //ラジエーションチェック
                {
                    // Counts OriginalOutput samples lying within 200 of zero. More than DataNum /
                    // 2 such samples rejects the measurement: both outputs are zeroed and false is
                    // returned, even though gains were already computed.
                    int smallSampleCount = 0;
                    for (i = 0; i < DataNum - 1; i++)
                    {
                        if (OriginalOutput[i] >= 0 && OriginalOutput[i] < 200)
                        {
                            smallSampleCount++;
                        }
                        if (OriginalOutput[i] >= -200 && OriginalOutput[i] <= 0)
                        {
                            smallSampleCount++;
                        }
                    }
                    if (smallSampleCount > DataNum / 2)
                    {
                        curPropGain = 0;
                        curInteGain = 0;
                        return false;
                    }
                }
                curPropGain = curPropGainCaluMag;
                curInteGain = curInteGainCaluMag;
            }
            return true;
        }
    }
}
