using SampleProject.Model.Language;
using System;

namespace SampleProject.Model.Entity
{
    /// <summary>
    /// Monitor情報を保持するエンティティです。
    /// </summary>
    public class MonitorEntity
    {
        /// <summary>
        /// モニタID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// モニタ種別 を取得または設定します。
        /// </summary>
        public int Type { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当項目 を取得します。
        /// </summary>
        public string Name
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // The key is this property's own name via nameof, so a rename of Name changes what
                // is passed to the lookup.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(Name));
            }
        }

        /// <summary>
        /// モニタ種別名(日本語) を取得または設定します。
        /// </summary>
        public string NameJA { get; set; }

        /// <summary>
        /// モニタ種別名(英語) を取得または設定します。
        /// </summary>
        public string NameEN { get; set; }

        /// <summary>
        /// モニタ種別名(韓国語) を取得または設定します。
        /// </summary>
        public string NameKO { get; set; }

        /// <summary>
        /// モニタ種別名(簡体字) を取得または設定します。
        /// </summary>
        public string NameZH { get; set; }

        /// <summary>
        /// 信号ニックネーム を取得または設定します。
        /// </summary>
        public string SignalNickName { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当単位系 を取得します。
        /// </summary>
        public string Unit
        {
            // The result depends on the current culture at read time, so the value can change
            // between reads if the language is switched.
            get
            {
                // nameof(Unit) ties the key to this property; a rename changes the key passed to
                // the lookup.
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
        /// 単位換算式 を取得または設定します。
        /// </summary>
        public double Scaling { get; set; }

        /// <summary>
        /// ピンNo を取得または設定します。
        /// </summary>
        public int PinNo { get; set; }

        /// <summary>
        /// 位置制御モードで使用可否 を取得または設定します。
        /// </summary>
        public int IsEnablePosition { get; set; }

        /// <summary>
        /// 速度制御モードで使用可否 を取得または設定します。
        /// </summary>
        public int IsEnableSpeed { get; set; }

        /// <summary>
        /// トルク制御モードで使用可否 を取得または設定します。
        /// </summary>
        public int IsEnableTorque { get; set; }

        /// <summary>
        /// 入力ピン設定可否 を取得または設定します。
        /// </summary>
        public int IsInput { get; set; }

        /// <summary>
        /// 2F_variableNo を取得または設定します。
        /// </summary>
        public int Command2FVarNo { get; set; }

        /// <summary>
        /// 2F_物理信号bit x3PhysicalSignalBit を取得または設定します。
        /// </summary>
        public int Command2FX3PhysicalSignalBit { get; set; }

        /// <summary>
        /// 2F_論理信号bit logicalSignalBit を取得または設定します。
        /// </summary>
        public int Command2FLogicalSignalBit { get; set; }

        /// <summary>
        /// 推定負荷_33Hexコマンド用_物理信号Bit polarityX3PhysicalSignalBit を取得または設定します。
        /// </summary>
        public int Command33PhysicalSignalBit { get; set; }

        /// <summary>
        /// 推定負荷_33Hexコマンド用_論理信号Bit polarityLogicalSignalBit を取得または設定します。
        /// </summary>
        public int Command33LogicalSignalBit { get; set; }

        /// <summary>
        /// 使用可否 を取得または設定します。
        /// </summary>
        public int IsEnable { get; set; }
    }
}
