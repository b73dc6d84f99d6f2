/*
 * Holds the channel layout of a waveform measurement as ChNum slots. Each slot holds a parameter
 * number, 0xff for unused, or 60 for the digital signal channel. Constructors size the array
 * through InitChannels, which clears every slot to 0xff. The resizing constructor carries over a
 * previous layout and keeps the digital channel when slots run short. The query methods report
 * usage, duplicates and analog/digital counts, and SetPresetData loads up to eight preset values.
 */
using System;
using System.Linq;
using Newtonsoft.Json;
using SampleProject.Model.Logs;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// 波形グラフ 測定設定
    /// </summary>
    [Serializable]
    public class WaveGraphicMeasurementParameter
    {

        /// <summary>
        /// ドライブI/O信号未使用を意味する
        /// </summary>
        public const byte UnUsed = 0xff;

        /// <summary>
        /// ドライブI/O信号CH投入時に設定する数値
        /// </summary>
        public const int DigitalSignal = 60;

        /// <summary>
        /// 測定パラメータの識別値
        /// </summary>
        public enum MeasurementParameterId
        {
            /// <summary>実速度</summary>
            ChannelRealSpeed = 0,

            /// <summary>位置指令速度</summary>
            ChannelPositionCommandSpeedData = 1,

            /// <summary>TRQ-reference</summary>
            ChannelTorque = 4,

            /// <summary>位置偏差</summary>
            ChannelPositionCommandDeviationData = 30,
        };

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public WaveGraphicMeasurementParameter() { }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="chNum"></param>
        public WaveGraphicMeasurementParameter(int chNum)
        {
            InitChannels(chNum);
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src"></param>
        public WaveGraphicMeasurementParameter(WaveGraphicMeasurementParameter src)
        {
            // A null source still produces a usable one-channel layout, with its slot unused and
            // Mode left at its default.
            if (src == null)
            {
                InitChannels(1);
                return;
            }

            this.Mode = src.Mode;
            InitChannels(src.ChNum);
            // Copies ChNum slots into the freshly cleared array, so the copy does not share the
            // source's Channels array.
            System.Array.Copy(src.Channels, this.Channels, this.ChNum);
        }

        /// <param name="chNum"></param>
        /// <param name="src">コピー元</param>
        public WaveGraphicMeasurementParameter(int chNum, WaveGraphicMeasurementParameter src)
        {
            // Channel counts of zero or below are raised to one.
            if (chNum <= 0)
            {
                chNum = 1;
            }

            InitChannels(chNum);

            if (src == null) { return; }

            this.Mode = src.Mode;

            // A simple copy applies when the new size fits all source slots, when the source has
            // no digital channel, or when its analog count is below the new size. Source [1, 4,
            // 30, 60] into 2 slots meets none of these, so slot 0 takes 1 and the first free slot
            // gets 60, giving [1, 60]. Source [1, 60, 255, 255] into 2 slots has one analog
            // channel and is copied as [1, 60].
            var isChMore = src.ChNum <= ChNum;
            var isDigitalUnUse = !src.HasDigitalCh();
            var isAnalogUnUse = src.GetUsedAnalogChNum() < ChNum;

            // 1. 指定されたチャンネル数が現在の構成チャンネル数以下、デジタルchが存在しない、またはアナログの空きがある場合は単純コピーを行う
            // 2. それ以外の場合は最後のchにデジタルを格納する
            if (isChMore || isDigitalUnUse || isAnalogUnUse)
            {
                // 単純コピー（小さい方のch数まで）
                System.Array.Copy(src.Channels, this.Channels, isChMore ? src.ChNum : ChNum);
            }
            else
            {
                // 単純コピー（現在のch数-1まで）
                System.Array.Copy(src.Channels, this.Channels, ChNum - 1);
                // 最後にデジタルを格納する
                SetDigitalSignalUseToLastUnUsedCh();
            }
        }

        /// <summary>
        /// モード
        /// </summary>
        [JsonProperty("<Mode>k__BackingField")]
        public WaveGraphicMode Mode { get; set; }

        /// <summary>
        /// 測定パラメータ、サーボアンプの切り替えを行う必要があるため、基準値はここで持つ
        /// </summary>
        [JsonProperty("<ChNum>k__BackingField")]
        public int ChNum { get; set; }

        /// <summary>
        /// 各Chに紐づける保存パラメータを数値化した配列
        /// SetUnUsedToAllCh()で初期化している 0xff:未使用 デジタルの場合は60
        /// </summary>
        [JsonProperty("<Channels>k__BackingField")]
        public ushort[] Channels { get; set; }

        /// <summary>
        /// objの内容と等値判断を行う
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            var src = obj as WaveGraphicMeasurementParameter;
            if (src != null)
            {
                // Two layouts are equal when ChNum, the array length and every slot match in
                // order. Mode is not compared.
                if (this.ChNum != src.ChNum)
                {
                    return false;
                }
                if(Channels.Count() != src.Channels.Count())
                {
                    return false;
                }
                for (int i = 0; i < Channels.Count(); i++)
                {
                    if (!this.Channels[i].Equals(src.Channels[i]))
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

        /// <summary>
        /// 指定されたチャネルが使われているかどうか
        /// </summary>
        /// <param name="chNo">チャネル</param>
        /// <returns>true:使われている or indexが範囲外 false:未使用</returns>
        public bool IsUsed(int chNo)
        {
            // Out-of-range channel numbers are logged and reported as used, so callers searching
            // for a free slot skip them.
            if (chNo >= ChNum)
            {
                P7Log.Print(P7LogTypes.Normal, $"範囲外のCh番号を指定 要求したch番号:{chNo} ch数:{ChNum}");
                return true;
            }

            return Channels[chNo] != UnUsed;
        }

        /// <summary>
        /// 指定されたチャネルがデジタルで使われているかどうか
        /// </summary>
        /// <param name="chNo">チャネル番号</param>
        /// <returns>true:デジタル使用中 or 指定chNoが範囲外</returns>
        public bool IsDigitalCh(int chNo)
        {
            // Follows the same range rule as IsUsed: an out-of-range number is logged and counted
            // as digital.
            if (chNo >= ChNum)
            {
                P7Log.Print(P7LogTypes.Normal, $"範囲外のCh番号を指定 要求したch番号:{chNo} ch数:{ChNum}");
                return true;
            }

            return Channels[chNo] == DigitalSignal;
        }

        /// <summary>
        /// デジタルのchが存在するか
        /// </summary>
        /// <returns></returns>
        public bool HasDigitalCh()
        {
            // Scans the whole Channels array, not just the first ChNum slots.
            return Channels.Count(ch => ch == DigitalSignal) > 0;
        }

        /// <summary>
        /// すべてのチャネルを未使用に設定する
        /// </summary>
        public void SetUnUsedToAllCh()
        {
            // Only the first ChNum slots are cleared, so ChNum must not exceed the array length.
            for (int i = 0; i < ChNum; i++)
            {
                Channels[i] = UnUsed;
            }
        }

        /// <summary>
        /// デジタルchが存在しない時は未使用chにデジタルchを割り当てる
        /// </summary>
        public void SetDigitalSignalUseToLastUnUsedCh()
        {
            // Places at most one digital channel. Nothing happens if one already exists; otherwise
            // the lowest-numbered unused slot gets 60. If no slot is unused, the layout stays
            // without a digital channel.
            if (HasDigitalCh()) { return; }

            // チャンネル毎の処理を行う
            for (int i = 0; i < ChNum; i++)
            {
                // 未使用chにデジタルchが割り当てられるまで処理を繰り返す
                if (!IsUsed(i))
                {
                    Channels[i] = DigitalSignal;
                    break;
                }
            }
        }

        /// <summary>
        /// 重複しているchがあるか
        /// </summary>
        /// <returns></returns>
        public bool HasDuplicateCh()
        {
            // チャネル毎の処理を行う
            for (int cur_ch = 0; cur_ch < ChNum; cur_ch++)
            {
                // 未使用の場合は処理を行わない
                if (IsUsed(cur_ch))
                {
                    // Only later used slots are compared, so repeated 0xff entries never count as
                    // duplicates. [1, 255, 255, 1] returns true and [1, 255, 255, 4] returns
                    // false.
                    for (int i = cur_ch + 1; i < ChNum; i++)
                    {
                        // 以降の使用中チャネルの中に設定されているパラメータが合致するものがあるかを比較する
                        if (IsUsed(i) && Channels[cur_ch] == Channels[i])
                        {
                            return true;
                        }
                    }
                }
            }

            return false;
        }

        /// <summary>
        /// プリセットCHを設定する
        /// </summary>
        /// <param name="p"></param>
        public void SetPresetData(PresetDataInfo p)
        {
            // The preset supplies eight values, so ChNum must be at most 8. Each byte is widened
            // into its ushort slot.
            var setVal = new byte[] { p.Channel0, p.Channel1, p.Channel2, p.Channel3, p.Channel4, p.Channel5, p.Channel6, p.Channel7 };
            for (int i = 0; i < ChNum; i++)
            {
                Channels[i] = setVal[i];
            }
        }

        /// <summary>
        /// 使用しているChの数
        /// </summary>
        /// <returns></returns>
        public int GetUsedChNum()
        {
            // Counts every slot that is not 0xff, including the digital slot.
            return Channels.Count(c => c != UnUsed);
        }

        /// <summary>
        /// 使用しているアナログパラメータの数
        /// </summary>
        /// <returns></returns>
        public int GetUsedAnalogChNum()
        {
            var usedCh = GetUsedChNum();

            // Subtracts one when any slot holds 60, so [1, 60, 255] gives 2 used and 1 analog.
            if (HasDigitalCh())
            {
                return usedCh - 1;
            }

            return usedCh;
        }

        /// <summary>
        /// 測定対象パラメータの初期化
        /// </summary>
        /// <param name="chNum"></param>
        private void InitChannels(int chNum)
        {
            ChNum = chNum;
            // Filling with 0xff matters because a new ushort array starts at 0, which is the
            // ChannelRealSpeed parameter number. Unfilled slots would otherwise read as measuring
            // real speed.
            Channels = new ushort[ChNum];
            SetUnUsedToAllCh();
        }
    }
}
