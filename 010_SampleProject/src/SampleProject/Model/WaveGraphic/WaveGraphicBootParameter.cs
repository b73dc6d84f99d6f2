/*
 * Carries the startup settings of a waveform capture: sampling cycle, trigger position and
 * combination, mode, and two trigger conditions. The JSON names use the auto-property
 * backing-field form, so JSON saved under those field names reads back into these properties. The
 * copy constructor builds new TriggerParameter objects instead of sharing the source's.
 */
using System;
using System.Runtime.Serialization;
using Newtonsoft.Json;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 波形グラフ起動パラメータ
    /// </summary>
    [Serializable]
    public class WaveGraphicBootParameter
    {
        private long samplingCycle;

        /// <summary>
        /// サンプリング周期 μs
        /// </summary>
        [DataMember]
        public long SamplingCycle
        {
            get => this.samplingCycle;
            set => this.samplingCycle = value;
        }

        /// <summary>
        /// トリガ位置
        /// </summary>
        [JsonProperty("<TrgPosition>k__BackingField")]
        public TriggerPosition TrgPosition { get; set; }

        /// <summary>
        /// トリガパラメータ
        /// </summary>
        [JsonProperty("<TriggerParameters>k__BackingField")]
        public TriggerParameter[] TriggerParameters { get; set; } = new TriggerParameter[2];

        /// <summary>
        /// モード
        /// </summary>
        [JsonProperty("<Mode>k__BackingField")]
        public WaveGraphicMode Mode { get; set; }

        /// <summary>
        /// トリガ条件
        /// </summary>
        [JsonProperty("<TrgCombination>k__BackingField")]
        public TriggerCombination TrgCombination { get; set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public WaveGraphicBootParameter()
        {
            // Fills both slots so that TriggerParameters never holds null after default
            // construction.
            for (int i = 0; i < this.TriggerParameters.Length; i++)
            {
                this.TriggerParameters[i] = new TriggerParameter();
            }
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src"></param>
        public WaveGraphicBootParameter(WaveGraphicBootParameter src)
        {
            this.Mode = src.Mode;
            this.SamplingCycle = src.SamplingCycle;
            this.TrgPosition = src.TrgPosition;
            this.TrgCombination = src.TrgCombination;
            // The property initializer has already created a two-element array here. Each source
            // trigger is rebuilt field by field, so later edits to the copy do not change the
            // source.
            for (int i = 0; i < src.TriggerParameters.Length; i++)
            {
                this.TriggerParameters[i] = new TriggerParameter
                {
                    Delay = src.TriggerParameters[i].Delay,
                    Filter = src.TriggerParameters[i].Filter,
                    TrgTarget = src.TriggerParameters[i].TrgTarget,
                    TrgSlope = src.TriggerParameters[i].TrgSlope,
                    TrgLevels = src.TriggerParameters[i].TrgLevels
                };
            }
        }

        /// <summary>
        /// Compares SamplingCycle, TrgPosition, TrgCombination and each TriggerParameter through
        /// TriggerParameter.Equals. Mode is not compared, so two instances that differ only in Mode
        /// are equal.
        /// </summary>
        public override bool Equals(object obj)
        {
            var src = obj as WaveGraphicBootParameter;
            if (src != null)
            {
                if (src.SamplingCycle != this.SamplingCycle)
                {
                    return false;
                }
                if (src.TrgPosition != this.TrgPosition)
                {
                    return false;
                }
                if (src.TrgCombination != this.TrgCombination)
                {
                    return false;
                }
                for (int i = 0; i < src.TriggerParameters.Length; i++)
                {
                    if (!src.TriggerParameters[i].Equals(this.TriggerParameters[i]))
                    {
                        return false;
                    }
                }

                return true;
            }

            return false;
        }
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
