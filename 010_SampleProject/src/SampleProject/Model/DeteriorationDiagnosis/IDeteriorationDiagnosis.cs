/*
 * Declares what a diagnosis implementation offers: two estimation monitors, reading the diagnosis
 * parameters with a bool result, and writing a given list back with the outcome reported as
 * ParameterWriteResult.
 */
using System.Collections.Generic;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;

namespace SampleProject.Model.DeteriorationDiagnosis
{
    /// <summary>
    /// 劣化診断（負荷特性・トルク指令の推定モニタ、診断のパラメータの読み書き）
    /// </summary>
    public interface IDeteriorationDiagnosis
    {
        /// <summary>劣化診断を有効にするパラメータのID</summary>
        int DeteriorationDiagnosisEnableParam { get; }

        EstimationMonitor GetLoadCharacteristicEstimationMonitor();

        EstimationMonitor GetTorqueCommandEstimationMonitor();

        bool ReadParameters();

        ParameterWriteResult WriteParameters(List<Parameter> parameters);
    }
}
