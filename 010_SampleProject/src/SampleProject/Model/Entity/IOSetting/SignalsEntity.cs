/*
 * Describes one signal that can be assigned to a pin: its code, a per-language name, the initial
 * bit assignment, pin and contact limits, overlap and same-set rules, the control modes that allow
 * it, and its direction. The three mode flags are bool here, whereas ControlModeEntity holds the
 * same three flags as int. ProhibitPins and OverlapLimit are kept as raw strings, so any splitting
 * into separate values happens outside this class.
 */
using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.IOSetting
{
    /// <summary>
    /// 信号端子名称
    /// </summary>
    public class SignalsEntity
    {
        /// <summary>ID</summary>
        public int Id { get; set; }

        /// <summary>信号コード</summary>
        public string SignalCode { get; set; }

        /// <summary>信号名 文化設定から取得します</summary>
        public string SignalName
        {
            // SignalName has no setter or backing field and is fetched on every read, so assign
            // SignalNameJA, SignalNameEN, SignalNameZH or SignalNameKO to change it.
            get
            {
                // nameof supplies the key "SignalName" to LanguageSettings; a non-string result
                // makes the cast throw.
                return (string)LanguageSettings.GetEntityCulturizeValue(this,nameof(SignalName));
            }
        }

        /// <summary>信号名（日本語）</summary>
        public string SignalNameJA { get; set; }

        /// <summary>信号名（英語）</summary>
        public string SignalNameEN { get; set; }

        /// <summary>信号名（中国語）</summary>
        public string SignalNameZH { get; set; }

        /// <summary>信号名（韓国語）</summary>
        public string SignalNameKO { get; set; }

        /// <summary>入力ビット割当値初期値</summary>
        public byte SettingValue_A { get; set; }

        /// <summary>各モードにおける禁則信号割り付けピン番号（CN1のみ有効 / CN4には登録されていない ） </summary>
        public string ProhibitPins { get; set; }

        /// <summary>：接点数の制限（CN1のみ有効 / CN4には登録されていない）</summary>
        public int ContactLimit { get; set; }

        /// <summary>
        /// 重複設定不可の信号（カンマ区切り）
        /// 例:９がセットされている場合は、９の代わりに15、45、66は重複する
        /// Solution-018/19/20怪我の位置方向選択信号の定義
        /// </summary>
        public string OverlapLimit { get; set; }

        /// <summary>
        /// 同一セット内で有効になる信号インデックス。
        /// ０アスタートで、８いめが０、９が１．１５が６となる
        /// 例：９の１は９、１５の１は１６
        /// </summary>
        public int SameSetLimit { get; set; }

        /// <summary>位置制御モード有効</summary>
        public bool IsEnablePosition { get; set; }

        /// <summary>速度制御モード有効</summary>
        public bool IsEnableSpeed { get; set; }

        /// <summary>トルク制御モード有効</summary>
        public bool IsEnableTorque { get; set; }

        /// <summary>入力信号</summary>
        public bool IsInput { get; set; }

        /// <summary>X系列対応</summary>
        public bool IsAOutput { get; set; }

        /// <summary>X系列対応</summary>
        public bool IsX4Connection { get; set; }

        /// <summary>論理番号</summary>
        public int LogicalSignNo { get; set; }
    }
}
