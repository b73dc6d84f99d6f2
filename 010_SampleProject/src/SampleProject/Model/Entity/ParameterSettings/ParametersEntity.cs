using SampleProject.Model.Language;
using System;

namespace SampleProject.Model.Entity.ParameterSettings
{
    /// <summary>
    /// Parameters情報を保持するエンティティです。
    /// </summary>
    public class ParametersEntity
    {
        /// <summary>
        /// パラメータID を取得または設定します。
        /// </summary>
        public int ParameterId { get; set; }

        /// <summary>
        /// 親ID を取得または設定します。
        /// </summary>
        public int ParentId { get; set; }

        /// <summary>
        /// ビット開始位置 を取得または設定します。
        /// </summary>
        public int FromBit { get; set; }

        /// <summary>
        /// ビット長 を取得または設定します。
        /// </summary>
        public int BitLength { get; set; }

        /// <summary>
        /// パラメータ直接設定可否 を取得または設定します。
        /// </summary>
        public int IsRtex { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当パラメータ名 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Name) is the lookup key, so renaming Name changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// パラメータ名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// パラメータ名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// パラメータ名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// パラメータ名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// オブジェクトコード を取得または設定します。
        /// </summary>
        public string ObjectCode { get; set; }

        /// <summary>
        /// オブジェクト名 を取得または設定します。
        /// </summary>
        public string ObjectName { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当単位系 を取得します。
        /// </summary>
        public string Unit
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Unit) is the lookup key; renaming Unit changes what the lookup receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Unit));
            }
        }

        /// <summary>
        /// 単位系(日本語) を取得または設定します。
        /// </summary>
        public string UnitJA { get; set; }
        /// <summary>
        /// 単位系(英語) を取得または設定します。
        /// </summary>
        public string UnitEN { get; set; }

        /// <summary>
        /// 単位系(韓国語) を取得または設定します。
        /// </summary>
        public string UnitKO { get; set; }

        /// <summary>
        /// 単位系(簡体字) を取得または設定します。
        /// </summary>
        public string UnitZH { get; set; }

        /// <summary>
        /// 最小値 を取得または設定します。
        /// </summary>
        public long Min { get; set; }

        /// <summary>
        /// 最大値 を取得または設定します。
        /// </summary>
        public long Max { get; set; }

        /// <summary>
        /// 初期値 を取得または設定します。
        /// </summary>
        public long Value { get; set; }

        /// <summary>
        /// リードオンリ属性 を取得または設定します。
        /// </summary>
        public int Attribute { get; set; }

        /// <summary>
        /// パラメータ種別 を取得または設定します。
        /// </summary>
        public int Type { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当メッセージ を取得します。
        /// </summary>
        public string Message
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(Message) is the lookup key, so a rename changes the key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Message));
            }
        }

        /// <summary>
        /// メッセージ(英語) を取得または設定します。
        /// </summary>
        public string MessageEN { get; set; }

        /// <summary>
        /// メッセージ(日本語) を取得または設定します。
        /// </summary>
        public string MessageJA { get; set; }

        /// <summary>
        /// メッセージ(韓国語) を取得または設定します。
        /// </summary>
        public string MessageKO { get; set; }

        /// <summary>
        /// メッセージ(簡体字) を取得または設定します。
        /// </summary>
        public string MessageZH { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目 を取得します。
        /// </summary>
        public string Items
        {
            // The result follows the current culture at read time rather than being stored here.
            get
            {
                // nameof(Items) is the lookup key; renaming Items changes what the lookup
                // receives.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Items));
            }
        }

        /// <summary>
        /// 項目(英語) を取得または設定します。
        /// </summary>
        public string ItemsEN { get; set; }

        /// <summary>
        /// 項目(日本語) を取得または設定します。
        /// </summary>
        public string ItemsJA { get; set; }

        /// <summary>
        /// 項目(韓国語) を取得または設定します。
        /// </summary>
        public string ItemsKO { get; set; }

        /// <summary>
        /// 項目(簡体字) を取得または設定します。
        /// </summary>
        public string ItemsZH { get; set; }

        /// <summary>
        /// 設定値単位 を取得または設定します。
        /// </summary>
        public double IncreaseValue { get; set; }

        /// <summary>
        /// 位置制御で使用可否 を取得または設定します。
        /// </summary>
        public int IsPosition { get; set; }

        /// <summary>
        /// 速度制御で使用可否 を取得または設定します。
        /// </summary>
        public int IsSpeed { get; set; }

        /// <summary>
        /// トルク制御で使用可否 を取得または設定します。
        /// </summary>
        public int IsTorque { get; set; }
        public int IsFullClose { get; set; }

        /// <summary>
        /// 警報・警告の設定可否 を取得または設定します。
        /// </summary>
        public int IsAlermAndWarning { get; set; }

        /// <summary>
        /// 参考コマンド用2直アンプパラメータ可否 を取得または設定します。
        /// </summary>
        public int IsAmpParam { get; set; }

        /// <summary>
        /// ゲイン体系連動対象 を取得または設定します。
        /// </summary>
        public int IsFitGainRelation { get; set; }
        /// <summary>
        /// パラメータ使用可否 を取得または設定します。
        /// </summary>
        public int IsEnable { get; set; }

        /// <summary>
        /// ゲイン体系連動が初期化実行パラメータ可・否を取得または設定します
        /// </summary>
        public int IsFitGain2InitParameter { get; set; }

        /// <summary>
        /// ゲイン体系連動が更新実行パラメータ可・否 を取得または設定します
        /// </summary>
        public int IsFitGain2UpdateParameter { get; set; }

        /// <summary>
        /// ゲイン体系連動のバックアップ実行パラメータ可・否を取得または設定します
        /// </summary>
        public int IsFitGain2BackupParameter { get; set; }

        /// <summary>
        /// パラメータEEP更新対象の可否 を取得または設定します
        /// </summary> 
        public int IsObjectEEP { get; set; }

        /// <summary>
        /// アナログ調整対象オブジェクト種別 を取得または設定します
        /// </summary>
        public int AnalogAdjustmentType { get; set; }

        /// <summary>
        /// ModBus対応パラメータ可否 を取得または設定します
        /// </summary>
        public int IsModbus { get; set; }
        /// <summary>
        /// パラメータ周波数特性色分類種別 を取得または設定します。
        /// </summary>
        public int FrequencyCharacteristicParameterType { get; set; }

        /// <summary>
        /// インデックス を取得または設定します。
        /// </summary>
        public string ObjectIndex { get; set; }

        /// <summary>
        /// サブインデックス を取得または設定します。
        /// </summary>
        public string ObjectSubIndex { get; set; }

        /// <summary>
        /// データ型 を取得または設定します。
        /// </summary>
        public string ObjectDataType { get; set; }

        /// <summary>
        /// リードオンリ設定 を取得または設定します。
        /// </summary>
        public int ObjectReadOnly { get; set; }

        /// <summary>
        /// AITuning調整対象可否 を取得または設定します。
        /// </summary>
        public int AITuningType { get; set; }
    }
}
