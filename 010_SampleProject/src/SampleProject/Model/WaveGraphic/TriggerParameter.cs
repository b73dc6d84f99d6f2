/*
 * Holds the settings of one trigger condition (target, filter, level, slope, delay) and compares
 * two instances by those five values. WaveGraphicBootParameter keeps two of them and calls this
 * Equals in its own comparison.
 */
using System.Runtime.Serialization;
using SampleProject.ViewModel.WaveGraphic;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// トリガパラメータ
    /// </summary>
    public class TriggerParameter
    {
        /// <summary>
        /// トリガ種類
        /// </summary>
        [DataMember]
        public byte TrgTarget { get; set; }

        /// <summary>
        /// トリガフィルタ
        /// </summary>
        [DataMember]
        public byte Filter { get; set; }

        /// <summary>
        /// トリガレベル
        /// </summary>
        [DataMember]
        public int TrgLevels { get; set; }

        /// <summary>
        /// トリガ条件
        /// </summary>
        [DataMember]
        public TriggerSlope TrgSlope { get; set; }

        /// <summary>
        /// トリガ遅延
        /// </summary>
        [DataMember]
        public byte Delay { get; set; }

        /// <summary>
        /// Returns false for null or for any object that is not a TriggerParameter. Otherwise all
        /// five properties must match, so a difference in Delay alone makes two instances unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            var src = obj as TriggerParameter;
            if (src != null)
            {
                if (src.TrgTarget != this.TrgTarget)
                {
                    return false;
                }
                if (src.Filter != this.Filter)
                {
                    return false;
                }
                if (src.TrgLevels != this.TrgLevels)
                {
                    return false;
                }
                if (src.TrgSlope != this.TrgSlope)
                {
                    return false;
                }
                if (src.Delay != this.Delay)
                {
                    return false;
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
