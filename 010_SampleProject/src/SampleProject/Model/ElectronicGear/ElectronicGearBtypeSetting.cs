/*
 * Computes a B-type electronic gear ratio from a servo amp's parameter list, and from it the
 * pulses per revolution, a pulse-to-revolution conversion and the JOG and speed-change-time
 * limits. A static table maps each related parameter role to its ID. The gear ratio is built by
 * resolving every role to a value (current, factory default or substituted) and passing that
 * dictionary to one shared formula. Pulses per revolution divide encoder increments by the ratio,
 * and the speed limits and pulse conversion build on that. The speed bit widths and the substitute
 * value are fixed at construction, so an instance fits the amp it was built for.
 */
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;
using SampleProject.Model.Device;
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using static SampleProject.Properties.Resources;

namespace SampleProject.Model.ElectronicGear
{
    public class ElectronicGearBtypeSetting : IElectronicGearSetting
    {
        /// <summary>
        /// Role-to-parameter-ID table shared by all lookups. The Select-based helpers read entries
        /// by position, so the order written here matters: index 1 is CycleTime and index 2 is
        /// EncoderIncrements.
        /// </summary>
        private static readonly Dictionary<RelatedParameterType, int> RelatedParameterIDs //Btype
            = new Dictionary<RelatedParameterType, int>()
            {
                { RelatedParameterType.ControlMode, 1000 },
                { RelatedParameterType.CycleTime, 33019000 },
                { RelatedParameterType.EncoderIncrements, 34055000 },
                { RelatedParameterType.MotorRevolutions, 34056000 },
                { RelatedParameterType.MotorShaftRevolutions, 34061000 },
                { RelatedParameterType.DrivingShaftRevolutions, 34062000 },
                { RelatedParameterType.Feed, 34064000 },
                { RelatedParameterType.FeedDrivingShaftRevolutions, 34065000 }
            };

        private readonly bool isA6;
        /// <summary>
        /// Substitute returned for EncoderIncrements or Feed when a forced read finds them outside
        /// their Min..Max range. The factory passes 1 shifted left by a per-model bit count, e.g. 1
        /// &lt;&lt; 23 = 8388608.
        /// </summary>
        private readonly int provisionalValue;

        /// <summary>
        /// Exponents set once by SetSpeedBits. jogSpeedBit gives the largest JOG count (2^bit - 1),
        /// and speedTimebit gives the divisor 2^bit in GetSpeedTimeLimit.
        /// </summary>
        private int jogSpeedBit;
        private int speedTimebit;

        public ElectronicGearBtypeSetting(bool isA6, string productNo, IFirmwareVersionInfo versionInfo, int provisionalValue = 0)
        {
            this.isA6 = isA6;
            SetSpeedBits(productNo, versionInfo);
            this.provisionalValue = provisionalValue;
        }

        public double GetGearRatioFactoryDefault(List<Parameter> parameters, int no = 0)
        {
            // Every related ID must be in the list: Find returns null for a missing one, and
            // reading FactoryDefaultValue then throws.
            var relatedParData = RelatedParameterIDs
                .ToDictionary(kvp => kvp.Key, kvp => parameters.Find(p => p.Id == kvp.Value).FactoryDefaultValue);

            double ratio = GetGearRatioInternal(relatedParData);
            // NaN only comes from a 0/0 inside the formula, so it is reported as ratio 0, the same
            // value the zero-divisor guard returns.
            ratio = double.IsNaN(ratio) ? 0 : ratio;
            return ratio;
        }

        public double GetGearRatio(List<Parameter> parameters, int no = 0, bool isfixedEncorderData = false)
        {
            // Unlike the factory-default path, values go through GetParameterValue, which may
            // substitute provisionalValue when isfixedEncorderData is true.
            var relatedParData = RelatedParameterIDs
                .ToDictionary(kvp => kvp.Key, kvp => GetParameterValue(kvp.Key, parameters, isfixedEncorderData));

            double ratio = GetGearRatioInternal(relatedParData);
            ratio = double.IsNaN(ratio) ? 0 : ratio;
            return ratio;
        }

        public string GetErrorMessage(List<Parameter> parameters, double electronicGearRatio)
        {
            var lowerLimit = 0.001;
            var upperLimit = isA6 ? 8000 : 128000;

            var cycleTime = GetCycleTime(parameters);
            var prohibitionCycleTime = 125000;
            // The cycle window is checked before the range. An A6 amp with cycle time 125000 or
            // less and a ratio other than exactly 1 gets only the high-speed message. For other
            // amps this flag is ignored and only the range applies.
            var isCycleTimeError = cycleTime <= prohibitionCycleTime && !Equals(electronicGearRatio, 1.0);
            if (isA6 && isCycleTimeError)
            {
                // Integer division gives 125 for the message placeholder.
                var highSpeedMinCycleTime = prohibitionCycleTime / 1000;
                return string.Format(MsgSetGearRatioForHighSpeedComm, highSpeedMinCycleTime); // ex)"ハイスピード通信対応機種は, サイクル < 125msec のとき、電子ギヤ比を、1に設定 してください。" 
            }

            // Subtracting or adding double.Epsilon leaves the bounds inclusive: exactly 0.001
            // passes, and so does the upper limit, 8000 on an A6 and 128000 otherwise.
            var isGearRatioError = electronicGearRatio < lowerLimit - double.Epsilon
                                   || electronicGearRatio > upperLimit + double.Epsilon;
            if (isGearRatioError)
            {
                return string.Format(MsgSetElectronicGearRatioRange, lowerLimit, upperLimit); // ex)"電子ギヤ比は、0.001以上, 128000以下で設定してください。"
            }
            return string.Empty;
        }

        public double GetPulse2Revolutions(List<Parameter> parameters, int pulse)
        {
            GetGearRatio(parameters);
            var pulsePerRevolution = GetPulsePerRevolution(parameters);
            var revolutions = pulse / pulsePerRevolution;
            revolutions = double.IsNaN(revolutions) ? 0 : revolutions;
            return revolutions;
        }

        /// <summary>
        /// 1回転あたりのパルス数(電子ギヤ比に基づいた見せかけのエンコーダ分解能)
        /// </summary>
        public double GetPulsePerRevolution(List<Parameter> parameters)
        {
            // Example: encoder increments 8388608 and gear ratio 2 give 4194304 apparent pulses
            // per revolution. A 0/0 yields NaN and is returned as 0.
            var gearRatio = GetGearRatio(parameters);
            var encoderIncrements = GetEncoderIncrements(parameters);
            var pulsePerRevolution = encoderIncrements / gearRatio;
            pulsePerRevolution = double.IsNaN(pulsePerRevolution) ? 0 : pulsePerRevolution;
            return pulsePerRevolution;
        }

        public Dictionary<RelatedParameterType, Parameter> GetRelatedParameters(List<Parameter> parameters)
        {
            return RelatedParameterIDs.ToDictionary(id => id.Key, parameter => parameters.FirstOrDefault(p => p.Id == parameter.Value));
        }

        public long GetJogSpeedLimit(List<Parameter> parameters, int min, int max)
        {
            // The largest count divided by pulses per revolution gives revolutions, and times 60
            // gives per minute. Example: (2^31 - 1) / 8388608 * 60 ≈ 15359.99, truncated to 15359
            // by the long cast.
            var limitJogSpeed = (Math.Pow(2, jogSpeedBit) - 1) / GetPulsePerRevolution(parameters) * 60;
            limitJogSpeed = double.IsNaN(limitJogSpeed) ? 0 : limitJogSpeed;
            var result = (long)limitJogSpeed;
            // A result inside (min, max] is returned. Above max yields max + 1, an out-of-range
            // value, and at or below min yields min.
            if (min < result)
            {
                if (result <= max)
                {
                    return result; // JOG速度型範囲内
                }
                else
                {
                    return max + 1; // JOG速度型範囲外
                }
            }

            // JOG速度型は下限値以上
            return min;
        }

        public long GetSpeedTimeLimit(List<Parameter> parameters, int min, int max, int targetSpeed)
        {
            // Example: targetSpeed 3000, 8388608 pulses per revolution and speedTimebit 32 give
            // 3000 / 60 * 8388608 / 4294967296 * 1000 = 97.66, truncated to 97.
            var limitSpeedTime = targetSpeed / 60.0 * GetPulsePerRevolution(parameters) / Math.Pow(2, speedTimebit) * 1000;
            limitSpeedTime = double.IsNaN(limitSpeedTime) ? 0 : limitSpeedTime;
            var result = (long)limitSpeedTime;
            // Unlike the JOG limit, a result above max clamps to max, and a result at or below min
            // returns min - 1, one below the allowed range.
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

            // 速度変化時間型は下限値以上 エラーチェック抜けた場合はの値が入る可能性がある
            return min - 1;
        }

        public long GetEncoderIncrements(List<Parameter> parameters)
        {
            // Builds every related value in table order, with 0 for a missing parameter, then
            // takes position 2, the EncoderIncrements entry.
            var encoderIncrements = RelatedParameterIDs
                .Select(id => parameters.Find(p => p.Id == id.Value)?.Value ?? 0)
                .ToList();
            return encoderIncrements[2];
        }

        private double GetGearRatioInternal(Dictionary<RelatedParameterType, long> relatedParameters)
        {
            var result = 1.0;

            var controlMode = relatedParameters[RelatedParameterType.ControlMode];
            double encoderIncrements = relatedParameters[RelatedParameterType.EncoderIncrements];
            double motorRevoltions = relatedParameters[RelatedParameterType.MotorRevolutions];
            double motorShaftRevoltions = relatedParameters[RelatedParameterType.MotorShaftRevolutions];
            double drivingShaftRevoltions = relatedParameters[RelatedParameterType.DrivingShaftRevolutions];
            double feed = relatedParameters[RelatedParameterType.Feed];
            double feedDrivingShaftRevoltions = relatedParameters[RelatedParameterType.FeedDrivingShaftRevolutions];
            // A zero in any of the four divisors returns 0 without computing.
            // MotorShaftRevolutions is only a numerator and is not checked.
            if (motorRevoltions.Equals(0) || drivingShaftRevoltions.Equals(0) || feed.Equals(0) || feedDrivingShaftRevoltions.Equals(0))
            {
                result = 0;
                return result;
            }
            try
            {
                // Example: encoder 8388608 per 1 motor revolution, shaft ratio 1/1, and feed
                // 8388608 per 1 driving revolution give 8388608 * 1 / 8388608 = 1.0.
                result = (encoderIncrements / motorRevoltions) * (motorShaftRevoltions / drivingShaftRevoltions) / (feed / feedDrivingShaftRevoltions);
            }
            catch (DivideByZeroException e)
            {
                P7Log.Print(P7LogTypes.Exception, "0除算を検知：仕様上ありえない msg:" + e.Message);
                result = 0;
            }
            return result;
        }

        private long GetCycleTime(List<Parameter> parameters)
        {
            // Same positional lookup as GetEncoderIncrements: index 1 is the CycleTime entry, and
            // it reads 0 when that parameter is absent.
            var googs = RelatedParameterIDs.Select(id =>
            {
                var parameter = parameters.Find(p => p.Id == id.Value);
                return parameter?.Value ?? 0;
            }).ToList();
            return googs[1];
        }

        private long GetParameterValue(RelatedParameterType key, List<Parameter> parameters, bool isfixedEncorderData)
        {
            var keyValue = RelatedParameterIDs[key];
            // FirstOrDefault returns null for a missing ID, so callers must supply every related
            // parameter or reading Value throws.
            var parameter = parameters.FirstOrDefault(p => p.Id == keyValue);

            //戻り値が正しく取得できた場合はそのまま反映
            if (isfixedEncorderData == false)
            {
                return parameter.Value;
            }

            //エンコーダー分母、フィード長PU が設定範囲外のとき、強制書込み時は代替値を設定しマスタを書き込むようにする
            if (key == RelatedParameterType.EncoderIncrements || key == RelatedParameterType.Feed)
            {
                // Only EncoderIncrements and Feed are replaced, and only when outside [Min, Max].
                // All other roles return their stored value even in forced mode.
                if (parameter.Value < parameter.Min || parameter.Value > parameter.Max)
                {
                    return provisionalValue;
                }
            }
            return parameter.Value;
        }

        private void SetSpeedBits(string productNo, IFirmwareVersionInfo versionInfo)
        {
            var speedCalcBits = SeriesInfo.Instance.GetSpeedCalcBits(productNo, versionInfo);
            // A speed-calculation width of 32 selects exponents 31 and 32, and any other reported
            // width selects 63 and 64.
            jogSpeedBit = speedCalcBits == 32 ? 31 : 63;
            speedTimebit = speedCalcBits == 32 ? 32 : 64;
        }
    }
}
