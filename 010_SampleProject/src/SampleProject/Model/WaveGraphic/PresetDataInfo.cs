/*
 * Builds the settings for a preset waveform capture: eight channel codes, a sampling cycle, two
 * trigger conditions joined by a combination setting, labels in four languages, and a sixteen-slot
 * data-type table. The channels and every table slot start at 0xFF. One constructor loads these
 * values from a preset entity, looking up each trigger condition by id in a list of
 * trigger-parameter entities. The other copies an existing preset for a given product number. In
 * the copy, channels with no matching wave item become unused, code 30 is swapped for 5 on A6
 * products, and the sampling cycle is doubled on A6S products. When any channel is the digital
 * signal, the table is also filled with the ids of the digital wave items.
 */
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Device;
using SampleProject.Model.Entity;
using SampleProject.Model.Language;
using SampleProject.Types.Enums;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// プリセットデータ情報
    /// </summary>
    public class PresetDataInfo
    {
        /// <summary>
        /// 指令位置偏差（16bit）のコード（A7シリーズでの値）
        /// </summary>
        private const byte CommandUnitPositionDeviation16BitCode = 5;

        /// <summary>
        /// 指令位置偏差（32bit）のコード（A7シリーズでの値）
        /// </summary>
        private const byte CommandUnitPositionDeviation32BitCode = 30;


        /// <summary>
        /// CH0
        /// </summary>
        public byte Channel0 { get; set; } = 0xFF;

        /// <summary>
        /// CH1
        /// </summary>
        public byte Channel1 { get; set; } = 0xFF;

        /// <summary>
        /// CH2
        /// </summary>
        public byte Channel2 { get; set; } = 0xFF;

        /// <summary>
        /// CH3
        /// </summary>
        public byte Channel3 { get; set; } = 0xFF;

        /// <summary>
        /// CH4
        /// </summary>
        public byte Channel4 { get; set; } = 0xFF;

        /// <summary>
        /// CH5
        /// </summary>
        public byte Channel5 { get; set; } = 0xFF;

        /// <summary>
        /// CH6
        /// </summary>
        public byte Channel6 { get; set; } = 0xFF;

        /// <summary>
        /// CH7
        /// </summary>
        public byte Channel7 { get; set; } = 0xFF;

        /// <summary>
        /// データ型
        /// </summary>
        public byte[] DataType { get; set; } = Enumerable.Repeat((byte)0xFF, 16).ToArray();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="presetDatasEntity">プリセットデータエンティティ</param>
        /// <param name="presetTriggerParametersEntity">プリセットトリガパラメータエンティティ</param>
        public PresetDataInfo(PresetDatasEntity presetDatasEntity, List<PresetTriggerParametersEntity> presetTriggerParametersEntity)
        {
            // A null preset is replaced by a default entity, so the conversions below read its
            // default values. The trigger lookups still need entries whose ids match that entity's
            // trigger-parameter ids.
            if (presetDatasEntity == null)
            {
                presetDatasEntity = new PresetDatasEntity();
            }

            // Convert.ToByte throws OverflowException for a value outside 0 to 255 instead of
            // wrapping it.
            this.Channel0 = System.Convert.ToByte(presetDatasEntity.Channel0);
            this.Channel1 = System.Convert.ToByte(presetDatasEntity.Channel1);
            this.Channel2 = System.Convert.ToByte(presetDatasEntity.Channel2);
            this.Channel3 = System.Convert.ToByte(presetDatasEntity.Channel3);
            this.Channel4 = System.Convert.ToByte(presetDatasEntity.Channel4);
            this.Channel5 = System.Convert.ToByte(presetDatasEntity.Channel5);
            this.Channel6 = System.Convert.ToByte(presetDatasEntity.Channel6);
            this.Channel7 = System.Convert.ToByte(presetDatasEntity.Channel7);

            // DataType is not set by this constructor, so a preset loaded from entities keeps all
            // 16 slots at 0xFF.
            this.SamplingCycle = System.Convert.ToInt64(presetDatasEntity.SamplingCycle);
            // Casting a number to an enum does not validate it, so a stored value with no named
            // member passes through unchanged.
            this.TrgPosition = (TriggerPosition)presetDatasEntity.TrgPosition;
            this.TrgCombination = (TriggerCombination)presetDatasEntity.TrgCombination;

            // トリガー条件0
            var presetTriggerParameter0 = presetTriggerParametersEntity.Find(v => v.PresetTriggerParameterId == presetDatasEntity.TriggerParameter0Id);
            // List.Find returns null when no entry has the matching id, and reading its members
            // then throws NullReferenceException. The list must therefore hold the entry
            // referenced by TriggerParameter0Id, and likewise for condition 1 below.
            this.TriggerParameterTrgTarget0 = System.Convert.ToByte(presetTriggerParameter0.TriggerParameterTrgTarget);
            this.TriggerParameterFilter0 = System.Convert.ToByte(presetTriggerParameter0.TriggerParameterFilter);
            this.TriggerParameterTrgLevels0 = presetTriggerParameter0.TriggerParameterTrgLevels;
            this.TriggerParameterTrgTrgSlope0 = (TriggerSlope)presetTriggerParameter0.TriggerParameterTrgTrgSlope;

            // トリガー条件1
            var presetTriggerParameter1 = presetTriggerParametersEntity.Find(v => v.PresetTriggerParameterId == presetDatasEntity.TriggerParameter1Id);
            this.TriggerParameterTrgTarget1 = System.Convert.ToByte(presetTriggerParameter1.TriggerParameterTrgTarget);
            this.TriggerParameterFilter1 = System.Convert.ToByte(presetTriggerParameter1.TriggerParameterFilter);
            this.TriggerParameterTrgLevels1 = presetTriggerParameter1.TriggerParameterTrgLevels;
            this.TriggerParameterTrgTrgSlope1 = (TriggerSlope)presetTriggerParameter1.TriggerParameterTrgTrgSlope;

            // Null or empty labels become string.Empty, so none of the four labels is null after
            // this constructor.
            this.LabelEN = string.IsNullOrEmpty(presetDatasEntity.LabelEN) ? string.Empty : presetDatasEntity.LabelEN;
            this.LabelJA = string.IsNullOrEmpty(presetDatasEntity.LabelJA) ? string.Empty : presetDatasEntity.LabelJA;
            this.LabelKO = string.IsNullOrEmpty(presetDatasEntity.LabelKO) ? string.Empty : presetDatasEntity.LabelKO;
            this.LabelZH = string.IsNullOrEmpty(presetDatasEntity.LabelZH) ? string.Empty : presetDatasEntity.LabelZH;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="source">コピー元</param>
        /// <param name="productNo">対象機種の型式</param>
        public PresetDataInfo(PresetDataInfo source, string productNo, List<WaveGraphItem> waveGraphItems)
        {
            // The series checks are made once per copy, and isA6 is reused for all eight channels.
            var isA6 = SeriesInfo.Instance.IsA6(productNo);
            // Each channel is checked against waveGraphItems and possibly remapped, so the copy
            // can differ from the source. For example, a source channel with no matching item
            // becomes UnUsed here.
            this.Channel0 = CheckExistAndCollectionValue(source.Channel0, isA6, waveGraphItems);
            this.Channel1 = CheckExistAndCollectionValue(source.Channel1, isA6, waveGraphItems);
            this.Channel2 = CheckExistAndCollectionValue(source.Channel2, isA6, waveGraphItems);
            this.Channel3 = CheckExistAndCollectionValue(source.Channel3, isA6, waveGraphItems);
            this.Channel4 = CheckExistAndCollectionValue(source.Channel4, isA6, waveGraphItems);
            this.Channel5 = CheckExistAndCollectionValue(source.Channel5, isA6, waveGraphItems);
            this.Channel6 = CheckExistAndCollectionValue(source.Channel6, isA6, waveGraphItems);
            this.Channel7 = CheckExistAndCollectionValue(source.Channel7, isA6, waveGraphItems);

            var isSeriesA6S = SeriesInfo.Instance.IsSeriesA6S(productNo);
            // Example: a source cycle of 125 becomes 250 for an A6S product and stays 125 for any
            // other product.
            this.SamplingCycle = source.SamplingCycle * (isSeriesA6S ? 2 : 1);
            // The trigger settings are enum, byte and int values, so they are assigned as
            // independent copies.
            this.TrgPosition = source.TrgPosition;
            this.TrgCombination = source.TrgCombination;
            this.TriggerParameterTrgTarget0 = source.TriggerParameterTrgTarget0;
            this.TriggerParameterTrgTarget1 = source.TriggerParameterTrgTarget1;
            this.TriggerParameterFilter0 = source.TriggerParameterFilter0;
            this.TriggerParameterFilter1 = source.TriggerParameterFilter1;
            this.TriggerParameterTrgLevels0 = source.TriggerParameterTrgLevels0;
            this.TriggerParameterTrgLevels1 = source.TriggerParameterTrgLevels1;
            this.TriggerParameterTrgTrgSlope0 = source.TriggerParameterTrgTrgSlope0;
            this.TriggerParameterTrgTrgSlope1 = source.TriggerParameterTrgTrgSlope1;

            // The labels are copied as they stand, without the empty-string normalization of the
            // entity constructor.
            this.LabelEN = source.LabelEN;
            this.LabelJA = source.LabelJA;
            this.LabelKO = source.LabelKO;
            this.LabelZH = source.LabelZH;

            // Without a digital-signal channel, the table keeps its 0xFF initializer. The check
            // reads the channels already remapped above, so it must stay after them.
            if (!this.IsExistDigitalSignal()) return;
            // Only items with IsDigital set and a non-negative ParameterId are kept, in list
            // order, and that order decides which slot each id lands in.
            var digitalWaves = waveGraphItems.Where(x => x.IsDigital && x.ParameterId >= 0).ToList();
            // The loop stops at whichever is shorter, the 16 slots or the filtered list. Example:
            // 20 qualifying items fill all 16 slots with the first 16 ids, while 3 items fill
            // slots 0 to 2 and leave slots 3 to 15 at 0xFF.
            for (var index = 0; index < this.DataType.Length && index < digitalWaves.Count; index++)
            {
                this.DataType[index] = (byte)digitalWaves[index].Id;
            }
        }

        /// <summary>
        /// サンプリング周期
        /// </summary>
        public long SamplingCycle { get; set; }

        /// <summary>
        /// トリガ位置フラグ（0：前方、1：中央、2：後方）
        /// </summary>
        public TriggerPosition TrgPosition { get; set; }

        /// <summary>
        /// トリガ条件論理演算子　0：AND、1：OR
        /// </summary>
        public TriggerCombination TrgCombination { get; set; }

        /// <summary>
        /// トリガー条件0：トリガ信号
        /// </summary>
        public byte TriggerParameterTrgTarget0 { get; set; }

        /// <summary>
        /// トリガー条件1：トリガ信号
        /// </summary>
        public byte TriggerParameterTrgTarget1 { get; set; }

        /// <summary>
        /// トリガー条件0：波形フィルタ
        /// </summary>
        public byte TriggerParameterFilter0 { get; set; }

        /// <summary>
        /// トリガー条件1：波形フィルタ
        /// </summary>
        public byte TriggerParameterFilter1 { get; set; }

        /// <summary>
        /// トリガー条件0：トリガレベル
        /// </summary>
        public int TriggerParameterTrgLevels0 { get; set; }

        /// <summary>
        /// トリガー条件1：トリガレベル
        /// </summary>
        public int TriggerParameterTrgLevels1 { get; set; }

        /// <summary>
        /// トリガー条件0：トリガスロープ
        /// </summary>
        public TriggerSlope TriggerParameterTrgTrgSlope0 { get; set; }

        /// <summary>
        /// トリガー条件1：トリガスロープ
        /// </summary>
        public TriggerSlope TriggerParameterTrgTrgSlope1 { get; set; }

        /// <summary>
        /// ラベル
        /// </summary>
        public string Label
        {
            get
            {
                // Returns whatever LanguageSettings.GetEntityCulturizeValue yields for this
                // instance and the name "Label", cast to string. The cast throws
                // InvalidCastException if that result is a non-string object.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, "Label");
            }
        }

        /// <summary>
        /// ラベル（英語）
        /// </summary>
        public string LabelEN { get; set; }

        /// <summary>
        /// ラベル（日本語）
        /// </summary>
        public string LabelJA { get; set; }

        /// <summary>
        /// ラベル（韓国語）
        /// </summary>
        public string LabelKO { get; set; }

        /// <summary>
        /// ラベル（中国語）
        /// </summary>
        public string LabelZH { get; set; }

        /// <summary>
        /// チャンネル番号が存在するかチェックし、チャンネル番号と必要に応じて変換した値を元に変換後のチャンネル番号を取得。
        /// </summary>
        /// <param name="channelNo">チャンネル番号。</param>
        /// <param name="isA6">対象機種がA6かどうかのフラグ。</param>
        /// <param name="waveGraphItems">波形項目のリスト。</param>
        /// <returns>存在するチャンネル番号、もしくは定義された変換後のチャンネル番号。</returns>
        private byte CheckExistAndCollectionValue(byte channelNo, bool isA6, List<WaveGraphItem> waveGraphItems)
        {
            // A channel is kept only if some wave item has that Id, or if it is the digital-signal
            // code, which needs no item. Example: with items of Id 1, 2 and 30, channel 2 is kept
            // and channel 7 becomes UnUsed. An empty item list turns every channel except the
            // digital signal into UnUsed.
            if (!waveGraphItems.Any(x => x.Id == channelNo) && channelNo != WaveGraphicMeasurementParameter.DigitalSignal)
            {
                // 存在しない場合は未割り当て
                return WaveGraphicMeasurementParameter.UnUsed;
            }

            // On an A6 product, a channel holding 30 becomes 5. This happens only after the
            // existence check, so 30 must match an item Id, or the channel has already become
            // UnUsed. Non-A6 products keep 30.
            if (isA6 && channelNo == CommandUnitPositionDeviation32BitCode)
            {
                return CommandUnitPositionDeviation16BitCode;
            }

            // Any other existing code, and the digital-signal code, is returned unchanged.
            return channelNo;
        }

        /// <summary>
        /// デジタル信号が存在するかチェック
        /// </summary>
        private bool IsExistDigitalSignal()
        {
            // True when at least one of the eight channels equals the digital-signal code, and
            // false when none does.
            return this.Channel0 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel1 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel2 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel3 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel4 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel5 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel6 == WaveGraphicMeasurementParameter.DigitalSignal
                    || this.Channel7 == WaveGraphicMeasurementParameter.DigitalSignal;
        }
    }
}
