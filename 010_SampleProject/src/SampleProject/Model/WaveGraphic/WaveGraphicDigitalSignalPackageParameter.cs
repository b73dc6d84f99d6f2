/*
 * Describes which drive I/O signal sits in each of the 16 bit slots of the digital recording
 * package. Each byte in DataType is a signal number, or 0xff for an empty slot.
 * SettingStabilizationTime searches this array for the INP signal number and uses the slot
 * position as the bit to read from each digital sample.
 */
using System;
using System.Linq;
using Newtonsoft.Json;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 波形グラフ記録データ用パッケージパラメータ
    /// </summary>
    [Serializable]
    public class WaveGraphicDigitalSignalPackageParameter
    {
        /// <summary>
        /// 記録データ用パッケージの用意できるドライブ内I/Oの信号数
        /// </summary>
        public const int ChannelCount = 16;

        /// <summary>
        /// ドライブI/O信号未使用を意味する
        /// </summary>
        public const byte UnUsed = 0xff;

        /// <summary>
        /// ドライブI/Oの信号番号種別
        /// </summary>
        [JsonProperty("<DataType>k__BackingField")]
        public byte[] DataType { get; set; } = new byte[ChannelCount] { UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed, UnUsed };

        /// <summary>
        /// モード
        /// </summary>
        [JsonProperty("<Mode>k__BackingField")]
        public WaveGraphicMode Mode { get; set; }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public WaveGraphicDigitalSignalPackageParameter() { }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src"></param>
        public WaveGraphicDigitalSignalPackageParameter(WaveGraphicDigitalSignalPackageParameter src)
        {
            this.Mode = src.Mode;
            // DataType already holds a fresh 16-slot array from the initializer, so the copy does
            // not share the source array.
            for (int i = 0; i < src.DataType.Length; i++)
            {
                this.DataType[i] = src.DataType[i];
            }
        }

        /// <summary>
        /// 指定されたチャネルが使われているかどうか
        /// </summary>
        /// <param name="ch">チャネル</param>
        /// <returns>true:使われている or indexが範囲外 false:未使用</returns>
        public bool IsUsed(int ch)
        {
            // Channel numbers past the 16 slots are reported as used, so a caller looking for a
            // free slot never picks one.
            if (ch >= ChannelCount)
            {
                return true;
            }

            return DataType[ch] != UnUsed;
        }

        /// <summary>
        /// 使用しているChの数
        /// </summary>
        /// <returns></returns>
        public int GetUsedChNum()
        {
            // Counts every slot that is not 0xff, so two configured signals give 2.
            return DataType.Count(c => c != UnUsed);
        }

        /// <summary>
        /// objの内容と等値判断を行う
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            var src = obj as WaveGraphicDigitalSignalPackageParameter;
            if (src != null)
            {
                // Only the DataType slots are compared; Mode is ignored.
                for (int i = 0; i < src.DataType.Length; i++)
                {
                    if (this.DataType[i] != src.DataType[i])
                    {
                        return false;
                    }
                }
                return true;
            }

            return false;
        }

        /// <summary>
        /// ハッシュ値を求める
        /// </summary>
        /// <returns></returns>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
