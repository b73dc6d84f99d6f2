/*
 * Computes an N-type electronic gear ratio from the amp's parameter list, choosing by control mode
 * between a numerator/denominator formula and an encoder-based formula. From that ratio it derives
 * pulses per revolution, the pulse-to-revolution conversion and the JOG and speed-change-time
 * limits. A static table maps parameter roles to IDs, and the constructor copies the four
 * command-numerator IDs into an array indexed by the no argument. Both gear-ratio entry points
 * resolve raw values and pass them to the same six-argument Calculated overload. Range limits and
 * speed bit widths are fixed per instance from isA6 and the product's reported speed-calculation
 * width.
 */
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using System;
using System.Collections.Generic;
using System.Linq;

using static SampleProject.Properties.Resources;
using ParameterSettings = SampleProject.Model.ParameterSettings;

namespace SampleProject.Model.ElectronicGear
{
    public class ElectronicGearNtypeSetting : IElectronicGearSetting
    {
        /// <summary>
        /// Role-to-ID table. Unlike the B-type table, entries are read by key here, so their order
        /// has no effect.
        /// </summary>
        private static readonly Dictionary<RelatedParameterType, int> RelatedParameterIDs //Ntype
            = new Dictionary<RelatedParameterType, int>()
            {
                { RelatedParameterType.ControlMode, 1000 },
                { RelatedParameterType.EncoderIncrements, 16010000 },
                { RelatedParameterType.PulseParRev, 8000 },
                { RelatedParameterType.Denominator, 10000 },
                { RelatedParameterType.FirstNumerator, 9000 },
                { RelatedParameterType.SecondNumerator, 5000000 },
                { RelatedParameterType.ThirdNumerator, 5001000 },
                { RelatedParameterType.FourthNumerator, 5002000 },
                { RelatedParameterType.CycleSetting, 7020000 },
                { RelatedParameterType.CycleExpansionSetting, 7091000 },
            };

        /// <summary>
        /// Allowed gear ratio range, 0.001 up to 8000 for A6 or 128000 otherwise. GetErrorMessage
        /// checks against it and shows it in its message.
        /// </summary>
        private readonly double minimumElectronicGearRatio;
        private readonly double maximumElectronicGearRatio;
        private readonly bool isA6;

        private int jogSpeedBit;
        private int speedTimebit;

        /// <summary>
        /// Parameter IDs of the first to fourth command numerators. Index no (0 to 3) chooses which
        /// numerator the gear ratio uses, and any other no throws IndexOutOfRangeException.
        /// </summary>
        private int[] directiveNumberOfParameterIds = new int[4];

        public ElectronicGearNtypeSetting(bool isA6, string productNo, IFirmwareVersionInfo versionInfo)
        {
            this.isA6 = isA6;
            minimumElectronicGearRatio = 0.001;
            maximumElectronicGearRatio = isA6 ? 8000 : 128000;
            SetSpeedBits(productNo, versionInfo);
            directiveNumberOfParameterIds[0] = RelatedParameterIDs[RelatedParameterType.FirstNumerator];
            directiveNumberOfParameterIds[1] = RelatedParameterIDs[RelatedParameterType.SecondNumerator];
            directiveNumberOfParameterIds[2] = RelatedParameterIDs[RelatedParameterType.ThirdNumerator];
            directiveNumberOfParameterIds[3] = RelatedParameterIDs[RelatedParameterType.FourthNumerator];
        }

        public double GetGearRatioFactoryDefault(List<ParameterSettings.Parameter> parameters, int no = 0)
        {
            // A missing numerator parameter returns 0 before any other lookup.
            var directiveNumber = parameters.FirstOrDefault(p => p.Id == directiveNumberOfParameterIds[no]);
            if (directiveNumber == null)
            {
                //指令分子(2～4)の提供開始はE7からなので、エラーチェック抜けた場合はすり抜けて返すことにする
                return 0;
            }

            // Control mode and encoder increments use current values, while pulses per revolution,
            // numerator and denominator use factory defaults, so the result mixes both sets. Each
            // looked-up parameter must exist or reading it throws.
            var controlMode = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.ControlMode]).Value;
            var encoderIncrements = GetEncoderIncrements(parameters);
            var pulseParRev = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.PulseParRev]).FactoryDefaultValue;
            var numerator = directiveNumber.FactoryDefaultValue;
            var denominator = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.Denominator]).FactoryDefaultValue;
            double ratio = Calculated(parameters, controlMode, encoderIncrements, pulseParRev, numerator, denominator);
            ratio = double.IsNaN(ratio) ? 0 : ratio;
            return ratio;
        }

        public double GetGearRatio(List<ParameterSettings.Parameter> parameters, int no = 0, bool isfixedEncorderData = false)
        {
            // Delegates the lookup and the formula choice to Calculated, then maps NaN to 0.
            double ratio = Calculated(parameters, no);
            ratio = double.IsNaN(ratio) ? 0 : ratio;
            return ratio;
        }

        public string GetErrorMessage(List<ParameterSettings.Parameter> parameters, double electronicGearRatio)
        {
            var cycleSetting = parameters.FirstOrDefault(x => x.Id == RelatedParameterIDs[RelatedParameterType.CycleSetting]);
            var cycleExtendedSetting = parameters.FirstOrDefault(x => x.Id == RelatedParameterIDs[RelatedParameterType.CycleExpansionSetting]);
            // The cycle configuration is computed only when both cycle parameters exist. Otherwise
            // it is 0, which lies below the 250 threshold and so counts as the prohibited range.
            var configurationScale = cycleSetting != null && cycleExtendedSetting != null
                ? Model.CommunicationSetting.RtexStateMonitor.CalcCycleConfig(cycleSetting.Value,
                    cycleExtendedSetting.Value)
                : 0;
            var prohibitedCycle = 250d;
            // A configuration of -1 is excluded from the cycle check. Example: an A6 amp with
            // configuration 125 and ratio 2 gets the high-speed message formatted with 250, while
            // a ratio of exactly 1 skips it.
            var isCycleTimeError = (!configurationScale.Equals(-1d)
                                    && configurationScale <= prohibitedCycle - double.Epsilon
                                    && !Equals(electronicGearRatio, 1.0));
            if (isA6 && isCycleTimeError)
            {
                return string.Format(MsgSetGearRatioForHighSpeedComm, prohibitedCycle); // ex)"ハイスピード通信対応機種は, サイクル < 125msec のとき、電子ギヤ比を、1に設定 してください。" 
            }

            // Epsilon padding leaves both bounds inclusive, so 0.001 and the maximum are accepted.
            var isGearRatioError = electronicGearRatio < minimumElectronicGearRatio - double.Epsilon
                                   || electronicGearRatio > maximumElectronicGearRatio + double.Epsilon;
            if (isGearRatioError)
            {
                return string.Format(MsgSetElectronicGearRatioRange, minimumElectronicGearRatio, maximumElectronicGearRatio); // ex)"電子ギヤ比は、0.001以上, 128000以下で設定してください。"
            }
            return string.Empty;
        }

        public double GetPulse2Revolutions(List<ParameterSettings.Parameter> parameters, int pulse)
        {
            // Example: 20480 pulses at 10000 pulses per revolution give 2.048 revolutions.
            var revolutions = pulse / GetPulsePerRevolution(parameters);
            revolutions = double.IsNaN(revolutions) ? 0 : revolutions;
            return revolutions;
        }

        public double GetPulsePerRevolution(List<ParameterSettings.Parameter> parameters)
        {
            // Calculated is called with numerator index 0, so the ratio here always comes from the
            // first command numerator. Example: encoder 20480 over ratio 2.048 gives 10000.
            var pulsePerRevolution = GetEncoderIncrements(parameters) / Calculated(parameters);
            pulsePerRevolution = double.IsNaN(pulsePerRevolution) ? 0 : pulsePerRevolution;
            return pulsePerRevolution;
        }

        public Dictionary<RelatedParameterType, ParameterSettings.Parameter> GetRelatedParameters(List<ParameterSettings.Parameter> parameters)
        {
            return RelatedParameterIDs.ToDictionary(id => id.Key, parameter => parameters.FirstOrDefault(p => p.Id == parameter.Value));
        }

        public long GetJogSpeedLimit(List<ParameterSettings.Parameter> parameters, int min, int max)
        {
            // Same clamping as the B-type JOG limit: (2^jogSpeedBit - 1) / pulses per revolution *
            // 60, truncated. It returns max + 1 above max and min at or below min.
            var limitJogSpeed = (Math.Pow(2, jogSpeedBit) - 1) / GetPulsePerRevolution(parameters) * 60;
            limitJogSpeed = double.IsNaN(limitJogSpeed) ? 0 : limitJogSpeed;
            var result = (long)limitJogSpeed;
            if (min < result)
            {
                if (result <= max)
                {
                    return result;
                }
                return max + 1;
            }
            return min;
        }

        public long GetSpeedTimeLimit(List<ParameterSettings.Parameter> parameters, int min, int max, int targetSpeed)
        {
            // Example: targetSpeed 3000, 10000 pulses per revolution and speedTimebit 32 give 50 *
            // 10000 / 4294967296 * 1000 ≈ 0.116. That truncates to 0, which is at or below min, so
            // the method returns min - 1.
            var limitSpeedTime = targetSpeed / 60.0 * GetPulsePerRevolution(parameters) / Math.Pow(2, speedTimebit) * 1000;
            limitSpeedTime = double.IsNaN(limitSpeedTime) ? 0 : limitSpeedTime;
            var result = (long)limitSpeedTime;
            if (min < result)
            {
                if (result <= max)
                {
                    return result; // 速度変化時間型範囲内
                }
                else
                {
                    return max; // 速度変化時間型範囲外
                }
            }
            return min - 1; // エラーチェック抜けた場合にすり抜ける値を返す
        }

        public long GetEncoderIncrements(List<ParameterSettings.Parameter> parameters)
        {
            // A stored value n maps to (n - 1) * 1024 increments, e.g. 21 gives 20480. A stored 0
            // or a missing parameter yields 0 rather than -1024.
            var encorderData = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.EncoderIncrements])?.Value ?? 0;
            // デバイス設定読み込み時、エンコーダ値が0の場合があるが、
            // 0の場合例外が発生するので、0の場合は、0と仮定みたいます
            return encorderData != 0 ? (encorderData - 1) * 1024 : 0;
        }

        /// <summary>
        /// Resolves current values for the chosen numerator and returns 0 when that numerator
        /// parameter is missing. Control mode, pulses per revolution and denominator must be
        /// present or reading Value throws.
        /// </summary>
        private double Calculated(List<ParameterSettings.Parameter> parameters, int no = 0)
        {
            var directiveNumber = parameters.FirstOrDefault(p => p.Id == directiveNumberOfParameterIds[no]);
            if (directiveNumber == null)
            {
                //指令分子(2～4)の提供開始はE7からなので、エラーチェック抜けた場合はすり抜けて返すことにする
                return 0;
            }

            var controlMode = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.ControlMode]).Value;
            var encoderIncrements = GetEncoderIncrements(parameters);
            var pulseParRev = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.PulseParRev]).Value;
            var numerator = directiveNumber.Value;
            var denominator = parameters.FirstOrDefault(p => p.Id == RelatedParameterIDs[RelatedParameterType.Denominator]).Value;
            return Calculated(parameters, controlMode, encoderIncrements, pulseParRev, numerator, denominator);
        }

        private double Calculated(List<ParameterSettings.Parameter> parameters, long controlMode, long encoderIncrements,
            long pulseParRev, long numerator, long denominator)
        {
            double result = 0;
            try
            {
                // Control mode 6 uses only numerator over denominator, and every other mode goes
                // through the encoder-based formula.
                if (controlMode == 6)
                {
                    result = CalculatedForFullClose(numerator, denominator);
                }
                else
                {
                    result = CalculatedForNotFullClose(pulseParRev, encoderIncrements, numerator, denominator);
                }
            }
            catch (DivideByZeroException e)
            {
                P7Log.Print(P7LogTypes.Exception, $"0除算を検知：仕様上ありえない msg:{e.Message}");
                result = 0;
            }
            return result;
        }

        /// <summary>
        /// Example: 10000 / 2500 = 4.0. A zero numerator returns 1.0 without dividing.
        /// </summary>
        private double CalculatedForFullClose(long numerator, long denominator)
        {
            // ゼロ除算例外が発生しないように分子がゼロなら1を返す
            return numerator != 0 ? (double)numerator / denominator : 1.0;
        }

        /// <summary>
        /// With pulses per revolution set, the ratio is encoder increments over that count, e.g.
        /// 20480 / 10000 = 2.048, and numerator and denominator are ignored. When it is 0,
        /// numerator over denominator is used, with encoder increments standing in when the
        /// numerator is 0.
        /// </summary>
        private double CalculatedForNotFullClose(long pulseParRev, long encoderIncrements, long numerator, long denominator)
        {
            var result = 0.0;
            if (pulseParRev == 0)
            {
                // ゼロ除算例外が発生しないように分子がゼロなら分子にエンコーダ分解能を代入する
                result = (numerator != 0 ? numerator : encoderIncrements) / (double)denominator;
            }
            else
            {
                result = encoderIncrements / (double)pulseParRev;
            }
            return result;
        }

        private void SetSpeedBits(string productNo, IFirmwareVersionInfo versionInfo)
        {
            var speedCalcBits = SeriesInfo.Instance.GetSpeedCalcBits(productNo, versionInfo);
            // A 32-bit width selects exponents 31 and 32, and any other width selects 63 and 64.
            jogSpeedBit = speedCalcBits == 32 ? 31 : 63;
            speedTimebit = speedCalcBits == 32 ? 32 : 64;
        }
    }
}
