/*
 * Holds one amplifier parameter: its definition from the database, its current value, and views
 * derived from both. The definition constructor and the file-only constructor assign the backing
 * field directly, so building a parameter raises no change event. Afterwards the Value setter, and
 * the DisplayValue and NumericValue setters that write through it, notify subscribers only on a
 * real change. The ID packs the assortment and number into one int, and the attribute bits decide
 * the data size, editability, saving and reboot behaviour. The copy constructor duplicates every
 * settable stored property through reflection, then optionally drops the edit state and work
 * buffer.
 */
using System;
using SampleProject.Types.Enums;

namespace SampleProject.Model.ParameterSettings
{
    /// <summary>
    /// アンプのパラメータ（定義と値）。ID は 分類×1000000 + 番号×1000。
    /// </summary>
    public class Parameter
    {
        /// <summary>ユーザーパラメータの最後の分類番号</summary>
        public const int UserParameterFinalAssortment = 15;

        // 属性のビット（本体プログラムの ATR_* と同じ値）
        private const int AttributeValidReboot = 0x0010;
        /// <summary>
        /// When set, IsUnuse is true, so CanEdit and IsEnableSave both become false and the
        /// parameter is left out of saved files.
        /// </summary>
        private const int AttributeNotUse = 0x0080;
        /// <summary>
        /// When set, CanEdit is false even if the parameter is in use.
        /// </summary>
        private const int AttributeReadOnly = 0x0100;
        /// <summary>
        /// This bit wins over AttributeValidReboot in RebootAttribute. RemoveConfigAttribute clears
        /// only this bit.
        /// </summary>
        private const int AttributeConfig = 0x1000;
        /// <summary>
        /// When set, Size is 4 bytes instead of 2. Parameters built from a file entry alone always
        /// get this attribute.
        /// </summary>
        private const int AttributePara32 = 0x8000;

        /// <summary>
        /// The constructors write this field directly, so construction never raises
        /// ParameterValueChangeEventHandler.
        /// </summary>
        private long value;

        /// <summary>値の変更を通知するデリゲート</summary>
        public delegate void ParameterValueChangeEvent(Parameter param);

        /// <summary>値が変わったときのイベント</summary>
        public event ParameterValueChangeEvent ParameterValueChangeEventHandler;

        /// <summary>データベースの行から作る</summary>
        public Parameter()
        {
        }

        /// <summary>複製を作る</summary>
        public Parameter(Parameter source, bool isClearEditedValue = false, bool isKeepReadWorkBuffer = false)
        {
            // Event subscribers are not copied, because the event is not a property. Value is
            // copied through its setter, but the new object has no subscribers yet.
            this.CopyFrom(source);
            if (isClearEditedValue)
            {
                this.EditedValue = null;
            }

            // Without this, the copy would share the same byte array as the source, because the
            // reflection copy assigns references.
            if (!isKeepReadWorkBuffer)
            {
                this.ReadWorkBuffer = null;
            }
        }

        /// <summary>ファイルにだけあるパラメータ（定義なし）を、IDと値から作る</summary>
        public Parameter(DeviceInformation.ParameterSetting setting)
        {
            // All other members keep their defaults: Min and Max are 0, IncreaseValue is 1, and
            // ObjectCode is empty, so ParameterType follows the assortment.
            this.Id = setting.Id;
            this.value = setting.Value;
            // This name makes CheckManufacturerUse return true until Name is replaced.
            this.Name = Properties.Resources.ForManufacturerUse;
            this.Attribute = AttributePara32;
            this.AddUndefParam = true;
        }

        /// <summary>定義を指定して作る（データベースの列順）</summary>
        public Parameter(int id, int parentId, int fromBit, short bitLength, byte isRtex, string name, string objectCode, string objectName, string unit,
            long min, long max, long value, ushort attribute, int type, string message, string items, double increaseValue,
            int isPosition, int isSpeed, int isTorque, int isFullClose, int isAlarmAndWarning, int isAmpParam, int isFitGainRelation, int isEnable,
            int isFitGain2InitParameter, int isFitGain2UpdateParameter, int isFitGain2BackupParameter, int isObjectEEP, int analogAdjustmentType,
            int isModbus, int frequencyCharacteristicParameterType, int objectIndex, int objectSubIndex, string objectDataType, int objectReadOnly, int aiTuningType)
        {
            this.Id = id;
            this.ParentId = parentId;
            this.FromBit = fromBit;
            this.BitLength = bitLength;
            this.IsRtex = isRtex;
            this.Name = name;
            this.ObjectCode = objectCode;
            this.ObjectName = objectName;
            this.Unit = unit;
            this.Min = min;
            this.Max = max;
            this.value = value;
            // The factory default is the value that came with the definition, so later Value
            // changes leave it unchanged.
            this.FactoryDefaultValue = value;
            this.Attribute = attribute;
            this.Type = type;
            this.Message = message;
            this.Items = items;
            this.IncreaseValue = increaseValue;
            this.IsPosition = isPosition;
            this.IsSpeed = isSpeed;
            this.IsTorque = isTorque;
            this.IsFullClose = isFullClose;
            this.IsAlermAndWarning = isAlarmAndWarning;
            this.IsAmpParam = isAmpParam;
            this.IsFitGainRelation = isFitGainRelation;
            // The integer goes into IsEnableValue, and the bool IsEnable is read from it.
            this.IsEnableValue = isEnable;
            this.IsFitGain2InitParameter = isFitGain2InitParameter;
            this.IsFitGain2UpdateParameter = isFitGain2UpdateParameter;
            this.IsFitGain2BackupParameter = isFitGain2BackupParameter;
            this.IsObjectEEP = isObjectEEP;
            this.AnalogAdjustmentType = analogAdjustmentType;
            this.IsModbus = isModbus;
            this.FrequencyCharacteristicParameterType = frequencyCharacteristicParameterType;
            this.ObjectIndex = objectIndex;
            this.ObjectSubIndex = objectSubIndex;
            this.ObjectDataType = objectDataType;
            this.ObjectReadOnly = objectReadOnly;
            this.AITuningType = aiTuningType;
        }

        #region ID
        /// <summary>分類と番号から ID を作る</summary>
        public static int GetId(int assortment, int no) => assortment * 1000000 + no * 1000;

        /// <summary>ID から分類を取り出す</summary>
        public static int GetAnssrotment(int id) => id / 1000000;

        /// <summary>ID から番号を取り出す</summary>
        public static int GetNo(int id) => id / 1000 % 1000;

        /// <summary>分類からパラメータ種別を決める</summary>
        public static ParameterType GetParameterType(int assortment) =>
            assortment < 0 ? ParameterType.INVALID : assortment <= UserParameterFinalAssortment ? ParameterType.USER : ParameterType.SYSTEM;
        #endregion

        #region 定義
        /// <summary>ID</summary>
        public int Id { get; set; }
        /// <summary>データベースのパラメータID</summary>
        public int ParameterId { get => this.Id; set => this.Id = value; }
        /// <summary>分類</summary>
        public int Assrotment => GetAnssrotment(this.Id);
        /// <summary>番号</summary>
        public int No => GetNo(this.Id);
        /// <summary>種別</summary>
        public ParameterType ParameterType => string.IsNullOrEmpty(this.ObjectCode) || this.ObjectCode == "-" ? GetParameterType(this.Assrotment) : ParameterType.OBJECT;
        /// <summary>親ID</summary>
        public int ParentId { get; set; }
        /// <summary>ビット開始位置</summary>
        public int FromBit { get; set; }
        /// <summary>ビット長</summary>
        public int BitLength { get; set; }
        /// <summary>RTEXで直接設定できるか</summary>
        public int IsRtex { get; set; }
        /// <summary>名前</summary>
        public string Name { get; set; } = string.Empty;
        /// <summary>オブジェクトのコード</summary>
        public string ObjectCode { get; set; } = string.Empty;
        /// <summary>オブジェクトの名前</summary>
        public string ObjectName { get; set; } = string.Empty;
        /// <summary>単位</summary>
        public string Unit { get; set; } = string.Empty;
        /// <summary>最小値</summary>
        public long Min { get; set; }
        /// <summary>最大値</summary>
        public long Max { get; set; }
        /// <summary>入力欄の最小値（単位つき、NumericValue と同じ）</summary>
        public double MinValue => this.Min * this.IncreaseValue;
        /// <summary>入力欄の最大値（単位つき、NumericValue と同じ）</summary>
        public double MaxValue => this.Max * this.IncreaseValue;
        /// <summary>属性</summary>
        public int Attribute { get; set; }
        /// <summary>データサイズ（バイト数：32ビットの属性なら4、ほかは2）</summary>
        public int Size => (this.Attribute & AttributePara32) != 0 ? 4 : 2;
        /// <summary>読み取り専用か</summary>
        public bool IsReadOnly => (this.Attribute & AttributeReadOnly) != 0;
        /// <summary>使わないパラメータか</summary>
        public bool IsUnuse => (this.Attribute & AttributeNotUse) != 0;
        /// <summary>編集できるか</summary>
        public bool CanEdit => !this.IsReadOnly && !this.IsUnuse;
        /// <summary>ファイルに保存するか</summary>
        public bool IsEnableSave => !this.IsUnuse;
        /// <summary>オブジェクトとして読み取り専用か</summary>
        public bool IsObjectReadOnlyAttrib => this.ObjectReadOnly != 0;
        /// <summary>EtherCATのオブジェクトか</summary>
        public bool IsEtherCATObject => this.ParameterType == ParameterType.OBJECT;
        /// <summary>入出力（ピン割付）のパラメータか</summary>
        public bool IsIo { get; set; }
        /// <summary>定義のないIDのために足したパラメータか</summary>
        public bool AddUndefParam { get; set; }
        /// <summary>コンフィグ時だけ登録するパラメータか</summary>
        public bool SetRegistOnlyConfigParam { get; set; }
        /// <summary>プリセットのお気に入りか</summary>
        public bool IsPresetFavorite { get; set; }
        /// <summary>並べ替えの順（ID順）</summary>
        public int Sorter => this.Id;
        /// <summary>型</summary>
        public int Type { get; set; }
        /// <summary>入力の型</summary>
        public InputTypes InputType => string.IsNullOrEmpty(this.Items) ? InputTypes.INT : InputTypes.ENUM;
        /// <summary>再起動の要否（属性のコンフィグ・電源再投入のビット）</summary>
        public RebootAttribute RebootAttribute =>
            (this.Attribute & AttributeConfig) != 0 ? RebootAttribute.Config : (this.Attribute & AttributeValidReboot) != 0 ? RebootAttribute.Reset : RebootAttribute.None;
        /// <summary>説明</summary>
        public string Message { get; set; } = string.Empty;
        /// <summary>選択肢（改行区切り）</summary>
        public string Items { get; set; } = string.Empty;
        /// <summary>選択肢</summary>
        public string[] SelectItems => string.IsNullOrEmpty(this.Items) ? new string[0] : this.Items.Replace("\r\n", "\n").Split('\n', '\r');
        /// <summary>説明（改行をそろえたもの）</summary>
        public string ParameterMessage => (this.Message ?? string.Empty).Replace("\r\n", "\n").Replace("\r", "\n");
        /// <summary>表示するパラメータ番号（ユーザー・システムは Pr分類.番号、オブジェクトはオブジェクトのコード）</summary>
        public string ParameterDisplayCode => this.ParameterType == ParameterType.OBJECT ? this.ObjectCode : $"Pr{this.Assrotment}.{this.No:00}";
        /// <summary>表示名（パラメータ番号を含まない）</summary>
        public string DisplayNameWithoutObjectCode => this.Name;
        /// <summary>単位つきの名前</summary>
        public string NameWithUnit => string.IsNullOrEmpty(this.Unit) || this.Unit == "-" ? this.Name : $"{this.Name}[{this.Unit}]";
        /// <summary>小数点以下の桁数（増分から）</summary>
        public int DecimalPlaces
        {
            // Counts the digits after the decimal point of the increment. For example, 0.01 gives
            // the text "0.01", the point is at index 1, and 4 - 1 - 1 = 2. An increment of 1 gives
            // 0.
            get
            {
                // The invariant culture makes the decimal separator always '.', whatever the
                // machine locale is.
                var text = this.IncreaseValue.ToString(System.Globalization.CultureInfo.InvariantCulture);
                var point = text.IndexOf('.');
                return point < 0 ? 0 : text.Length - point - 1;
            }
        }
        /// <summary>増分</summary>
        public double IncreaseValue { get; set; } = 1;
        /// <summary>
        /// These database flag columns are stored as raw integers and are not interpreted in this
        /// class. CopyFrom still copies them.
        /// </summary>
        public int IsPosition { get; set; }
        public int IsSpeed { get; set; }
        public int IsTorque { get; set; }
        public int IsFullClose { get; set; }
        public int IsAlermAndWarning { get; set; }
        public int IsAmpParam { get; set; }
        public int IsFitGainRelation { get; set; }
        /// <summary>有効か（データベースの値）</summary>
        public int IsEnableValue { get; set; } = 1;
        /// <summary>有効か</summary>
        public bool IsEnable { get => this.IsEnableValue != 0; set => this.IsEnableValue = value ? 1 : 0; }
        public int IsFitGain2InitParameter { get; set; }
        public int IsFitGain2UpdateParameter { get; set; }
        public int IsFitGain2BackupParameter { get; set; }
        public int IsObjectEEP { get; set; }
        public int AnalogAdjustmentType { get; set; }
        public int IsModbus { get; set; }
        public int FrequencyCharacteristicParameterType { get; set; }
        public int ObjectIndex { get; set; }
        public int ObjectSubIndex { get; set; }
        public string ObjectDataType { get; set; } = string.Empty;
        /// <summary>
        /// A non-zero value makes IsObjectReadOnlyAttrib true.
        /// </summary>
        public int ObjectReadOnly { get; set; }
        public int AITuningType { get; set; }
        #endregion

        #region 値
        /// <summary>値</summary>
        public long Value
        {
            get { return this.value; }
            set
            {
                // Assigning the same value again raises no event. ForceOnPropertyChanged notifies
                // without a change.
                if (this.value != value)
                {
                    this.value = value;
                    // Handlers run synchronously after the field is updated, so they read the new
                    // Value.
                    this.ParameterValueChangeEventHandler?.Invoke(this);
                }
            }
        }

        /// <summary>工場出荷値</summary>
        public long FactoryDefaultValue { get; set; }
        /// <summary>編集中の値</summary>
        public long? EditedValue { get; set; }
        /// <summary>読込み用の作業バッファ</summary>
        public byte[] ReadWorkBuffer { get; set; }
        /// <summary>選択状態</summary>
        public bool IsSelected { get; set; }
        /// <summary>表示する値</summary>
        public string DisplayValue
        {
            get
            {
                // An enum parameter shows the item at the value's index. For example, Items
                // "Off\nOn" with Value 1 gives "On". A negative or out-of-range value falls back
                // to the number.
                if (this.InputType == InputTypes.ENUM && this.Value >= 0 && this.Value < this.SelectItems.Length)
                {
                    return this.SelectItems[this.Value];
                }

                return this.Value.ToString();
            }
            set
            {
                // Item text is matched before any number is parsed. With Items "10\n20", setting
                // "20" stores index 1, not 20.
                var index = Array.IndexOf(this.SelectItems, value);
                if (index >= 0)
                {
                    this.Value = index;
                }
                else if (long.TryParse(value, out var number))
                {
                    // Text that is neither an item nor a number is ignored. Min and Max are not
                    // checked here; IsInRange does that.
                    this.Value = number;
                }
            }
        }

        /// <summary>単位つきの数値（値×増分）</summary>
        public double NumericValue
        {
            // For example, Value 150 with IncreaseValue 0.1 gives 15.0.
            get { return this.Value * this.IncreaseValue; }
            // Divides by the increment, treating 0 as 1, and rounds. For example, 15.04 / 0.1 =
            // 150.4 becomes 150. Math.Round rounds midpoints to the even number, so 2.5 becomes 2.
            set { this.Value = (long)Math.Round(value / (this.IncreaseValue == 0 ? 1 : this.IncreaseValue)); }
        }

        /// <summary>名前・説明・選択肢・単位を置き換える（モータ種別の定義など）</summary>
        public void ConvertParameter(string name, string message, string[] selectItems, string unit)
        {
            this.Name = name;
            this.Message = message;
            // Joining with "\n" matches the split in SelectItems. A null array empties Items,
            // which turns InputType into INT.
            this.Items = selectItems == null ? string.Empty : string.Join("\n", selectItems);
            this.Unit = unit;
        }

        /// <summary>最大値と最小値を置き換える</summary>
        public void UpdateMaxAndMin(long max, long min)
        {
            // The current Value is not checked against the new range.
            this.Max = max;
            this.Min = min;
        }

        /// <summary>属性を置き換える</summary>
        public void UpdateAttribute(int attribute)
        {
            this.Attribute = attribute;
        }

        /// <summary>コンフィグの属性を外す</summary>
        public void RemoveConfigAttribute()
        {
            // If the reboot bit is also set, RebootAttribute changes from Config to Reset.
            this.Attribute &= ~AttributeConfig;
        }

        /// <summary>値が変わっていなくても変更を通知する</summary>
        public void ForceOnPropertyChanged()
        {
            // Setting properties other than Value never notifies, so callers use this to refresh
            // subscribers.
            this.ParameterValueChangeEventHandler?.Invoke(this);
        }

        /// <summary>メーカー使用のパラメータか</summary>
        public bool CheckManufacturerUse()
        {
            // The check compares the name text only, so it depends on Name still holding the
            // resource string.
            return this.Name == Properties.Resources.ForManufacturerUse;
        }

        /// <summary>値が範囲内か</summary>
        public bool IsInRange(long v) => v >= this.Min && v <= this.Max;

        /// <summary>
        /// Copies through reflection every public property that has a setter and no index
        /// parameters. Computed getter-only properties are skipped. Arrays and other reference
        /// values are shared, not cloned.
        /// </summary>
        private void CopyFrom(Parameter source)
        {
            foreach (var property in typeof(Parameter).GetProperties())
            {
                // ParameterId aliases Id and IsEnable aliases IsEnableValue, so both are skipped.
                // DisplayValue and NumericValue are skipped because they write through Value,
                // which is copied on its own.
                if (property.CanWrite && property.GetIndexParameters().Length == 0 && property.Name != nameof(this.ParameterId) && property.Name != nameof(this.IsEnable) && property.Name != nameof(this.DisplayValue) && property.Name != nameof(this.NumericValue))
                {
                    property.SetValue(this, property.GetValue(source));
                }
            }
        }
        #endregion
    }
}
