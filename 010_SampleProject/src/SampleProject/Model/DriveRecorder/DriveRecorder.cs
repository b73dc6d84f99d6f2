/*
 * Keeps one set of drive recorder measurement conditions and converts it to and from the
 * amplifier's parameter list through DriveRecorderParameterConvert. InitDriveRecorderData must run
 * first: it creates WaveGraphicParameter for the current product number and reads the parameters
 * into it. Until then UpdateDriveRecorderParameters does nothing and GetDriveRecorderParameter
 * returns an empty map. UpdateParameters goes the other way, writing the converted values back
 * into matching Parameter objects.
 */
using SampleProject.Drivers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.DriveRecorder
{
    /// <summary>
    /// ドライブレコーダを持つアンプのレコーダ。測定条件とPr11.xxのパラメータの値を
    /// DriveRecorderParameterConvertで相互に変換する
    /// </summary>
    public class DriveRecorder : IDriveRecorder
    {
        /// <summary>
        /// Called on each use rather than stored as a value, so each Init or
        /// GetDriveRecorderParameter call sees the current product number.
        /// </summary>
        private readonly Func<string> getProductNo;

        public DriveRecorder(Func<ICom> getComFunc, Func<string> productNoFunc, Func<int> sequenceNoFunc, Func<string> displayNameFunc, Func<Parameter, long, ParameterWriteResult> writeParameterFunc)
        {
            getProductNo = productNoFunc;
        }

        public DriveRecorderWaveGraphicParameter WaveGraphicParameter { get; set; }

        /// <summary>
        /// 波形グラフの測定条件からドライブレコーダの測定条件を作る
        /// </summary>
        public static DriveRecorderWaveGraphicParameter CreateCopyConditionFromWaveGraphic(WaveGraphicParameter source)
        {
            return new DriveRecorderWaveGraphicParameter(source);
        }

        public void InitDriveRecorderData(long samplingCycleMin, List<Parameter> parameters)
        {
            // Each call replaces the previous conditions with a new object, so anything set on the
            // old one is lost.
            WaveGraphicParameter = new DriveRecorderWaveGraphicParameter(getProductNo());
            WaveGraphicParameter.SamplingCycleMin = samplingCycleMin;
            UpdateDriveRecorderParameters(parameters);
        }

        public void UpdateDriveRecorderParameters(List<Parameter> parameters)
        {
            if (WaveGraphicParameter == null || parameters == null)
            {
                return;
            }

            var convert = DriveRecorderParameterConvert.ConvertToWaveGraphicParameter;
            foreach (int id in DriveRecorderParameterConvert.DrcTargetPrmIds)
            {
                // If the list holds the same Id twice, only the first is read; an id missing from
                // the list, or with no converter entry, leaves its condition unchanged.
                Parameter param = parameters.FirstOrDefault(p => p.Id == id);
                if (param != null && convert.TryGetValue(id, out var func))
                {
                    func(Tuple.Create(param.Value, WaveGraphicParameter));
                }
            }
        }

        public void UpdateParameters(List<Parameter> parameters)
        {
            if (parameters == null)
            {
                return;
            }

            foreach (KeyValuePair<int, long> value in GetDriveRecorderParameter())
            {
                // Only parameters already in the list are updated; ids in the map with no match
                // are ignored and nothing is added.
                Parameter param = parameters.FirstOrDefault(p => p.Id == value.Key);
                if (param != null)
                {
                    param.Value = value.Value;
                }
            }
        }

        public Dictionary<int, long> GetDriveRecorderParameter()
        {
            if (WaveGraphicParameter == null)
            {
                return new Dictionary<int, long>();
            }

            return DriveRecorderParameterConvert.GetParameterData(WaveGraphicParameter, getProductNo());
        }
    }
}
