using SampleProject.Model.Language;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// PresetDatas情報を保持するエンティティです。
    /// </summary>
    public class PresetDatasEntity
    {
        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int PresetDataId { get; set; }

        /// <summary>
        /// CH0_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel0 { get; set; }

        /// <summary>
        /// CH1_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel1 { get; set; }

        /// <summary>
        /// CH2_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel2 { get; set; }

        /// <summary>
        /// CH3_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel3 { get; set; }

        /// <summary>
        /// CH4_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel4 { get; set; }

        /// <summary>
        /// CH5_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel5 { get; set; }

        /// <summary>
        /// CH6_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel6 { get; set; }

        /// <summary>
        /// CH7_記憶_波形ID を取得または設定します。
        /// </summary>
        public int Channel7 { get; set; }

        /// <summary>
        /// サンプリング周期ID を取得または設定します。
        /// </summary>
        public int SamplingCycle { get; set; }

        /// <summary>
        /// トリガ記録位置ID を取得または設定します。
        /// </summary>
        public int TrgPosition { get; set; }

        /// <summary>
        /// トリガ・パラメータ条件式ID を取得または設定します。
        /// </summary>
        public int TrgCombination { get; set; }

        /// <summary>
        /// トリガ・パラメータA パラメータIDを取得または設定します。
        /// </summary>
        public int TriggerParameter0Id { get; set; }

        /// <summary>
        /// トリガ・パラメータB パラメータIDを取得または設定します。
        /// </summary>
        public int TriggerParameter1Id { get; set; }

        /// <summary>
        /// データ種別ID を取得または設定します。
        /// </summary>
        public int DataTypeId { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当ラベル を取得します。
        /// </summary>
        public string Label
        {
            // The result follows the current culture at read time; there is no cached copy in this
            // entity.
            get
            {
                // nameof(Label) is the lookup key; renaming Label changes what the lookup
                // receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Label));
            }
        }

        /// <summary>
        /// ラベル(英語) を取得または設定します。
        /// </summary>
        public string LabelEN { get; set; }

        /// <summary>
        /// ラベル(日本語) を取得または設定します。
        /// </summary>
        public string LabelJA { get; set; }

        /// <summary>
        /// ラベル(韓国語) を取得または設定します。
        /// </summary>
        public string LabelKO { get; set; }

        /// <summary>
        /// ラベル(簡体字) を取得または設定します。
        /// </summary>
        public string LabelZH { get; set; }
    }
}
