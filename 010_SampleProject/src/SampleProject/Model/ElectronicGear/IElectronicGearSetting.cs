/*
 * Every member computes from the parameter list passed in, and the interface holds no state of its
 * own, so results follow whatever values the caller supplies in each call; no defaults to 0 and
 * isfixedEncorderData to false when omitted.
 */
using System.Collections.Generic;
using SampleProject.Model.ParameterSettings;

namespace SampleProject.Model.ElectronicGear
{
    /// <summary>
    /// 電子ギヤの設定（機種ごとの計算：ギヤ比、入力の検査、JOG速度・加減速時間の上限、関係するパラメータ）
    /// </summary>
    public interface IElectronicGearSetting
    {
        double GetGearRatioFactoryDefault(List<Parameter> parameters, int no = 0);

        double GetGearRatio(List<Parameter> parameters, int no = 0, bool isfixedEncorderData = false);

        string GetErrorMessage(List<Parameter> parameters, double electronicGearRatio);

        double GetPulse2Revolutions(List<Parameter> parameters, int pulse);

        double GetPulsePerRevolution(List<Parameter> parameters);

        Dictionary<RelatedParameterType, Parameter> GetRelatedParameters(List<Parameter> parameters);

        long GetJogSpeedLimit(List<Parameter> parameters, int min, int max);

        long GetSpeedTimeLimit(List<Parameter> parameters, int min, int max, int targetSpeed);

        long GetEncoderIncrements(List<Parameter> parameters);
    }
}
