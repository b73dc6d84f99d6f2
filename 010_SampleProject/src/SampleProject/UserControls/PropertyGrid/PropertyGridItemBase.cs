/*
 * Base view model for every property-grid row: id, label, displayed value, enable and visibility
 * flags, optional children and an optional visibility condition, with cloning and data-contract
 * serialization. One static event links all rows. Each DisplayValue change raises it with the
 * changed row as sender, and every subscribed row checks whether its Condition names the sender's
 * Id, then updates its own IsVisible from the sender's new value. Rows subscribe in the value and
 * copy constructors and after deserialization.
 */
using SolveRex.ViewModel;
using System;
using System.Collections.ObjectModel;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱うアイテムの基底クラス
    /// </summary>
    [DataContract(IsReference = true)]
    [KnownType("GetKnownTypes")]
    [Serializable]
    public class PropertyGridItemBase : ViewModelBase, ICloneable
    {
        #region private field
        /// <summary>
        /// Static, so one invocation list spans every subscribed row of every grid, and each change
        /// runs every subscribed row's ConditionCheck.
        /// </summary>
        private static EventHandler ConditionCheckEvent;
        private object displayValue;
        private long objectNo = 0;
        private bool isEnabled = true;
        private bool isVisible = true;
        #endregion

        #region public property
        /// <summary>
        /// Enum定数
        /// </summary>
        public enum DataTypes
        {
            Menu,
            Button,
            String,
            Bool,
            Numeric,
            Enum,
        }
        /// <summary>
        /// プロパティアイテムのID
        /// </summary>
        [DataMember(Order = 0)]
        public string Id { get; private set; }
        /// <summary>
        /// データの種類
        /// </summary>
        [DataMember]
        public DataTypes DataType { get; protected set; }
        /// <summary>
        /// 表示する名前
        /// </summary>
        [DataMember]
        public string Name { get; protected set; }
        /// <summary>
        /// 表示する値
        /// </summary>
        [DataMember(Order = 1)]
        public object DisplayValue
        {
            get { return this.displayValue; }
            set
            {
                // object != compares references, so an equal number boxed anew, or an equal but
                // distinct string, still counts as a change and re-raises both notifications.
                if (this.displayValue != value)
                {
                    //既存値とセット値が異なれば、値を反映する
                    this.displayValue = value;
                    OnPropertyChanged(() => this.DisplayValue);
                    // Raised after the property notification, once the field already holds the new
                    // value that dependent rows read.
                    OnConditionCheck();
                }
            }
        }
        /// <summary>
        /// 補足説明文
        /// </summary>
        public string Message { get; private set; }
        /// <summary>
        /// 値が変更された時にチェックする条件値
        /// </summary>
        [DataMember]
        public PropertyGridCondition Condition { get; set; }
        /// <summary>
        /// 画面上の Enable・Disabled を制御する
        /// true:Enable、false:Disabled
        /// </summary>
        public bool IsEnabled { get => isEnabled; set { isEnabled = value; OnPropertyChanged(() => IsEnabled); } }
        /// <summary>
        /// 画面上の表示・非表示を制御する
        /// true:表示、false:非表示
        /// </summary>
        public bool IsVisible { get => isVisible; set { isVisible = value; OnPropertyChanged(() => IsVisible); } }
        /// <summary>
        /// リストのデフォルト：0
        /// 行番号を表示するために使用する。
        /// </summary>
        public long ObjectNo { get => objectNo; set { objectNo = value; OnPropertyChanged(() => ObjectNo); } }
        /// <summary>
        /// 子要素
        /// </summary>
        [DataMember]
        public ObservableCollection<PropertyGridItemBase> Children { get; set; } = null;
        #endregion

        #region public method
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public PropertyGridItemBase() { }
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="id">プロパティアイテムのID</param>
        /// <param name="name">表示する名前</param>
        /// <param name="value">表示する値</param>
        /// <param name="message">補足説明文</param>
        public PropertyGridItemBase(string id, string name, object value, string message = "")
        {
            this.Id = id;
            this.Name = name;
            // The setter runs before this row subscribes, so a non-null initial value is broadcast
            // to rows already subscribed while this row misses it. A null value equals the null
            // field and raises nothing.
            this.DisplayValue = value;
            this.Message = message;
            // Items created through the parameterless constructor never subscribe, so their
            // Condition is never evaluated. Deserialized items subscribe in OnDeserialized.
            PropertyGridItemBase.ConditionCheckEvent += this.ConditionCheck;
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemBase(PropertyGridItemBase source)
        {
            // Used by every Clone override. Condition and reference-type values are shared with
            // the source. Children, IsEnabled, IsVisible and ObjectNo are not copied, so a clone
            // starts visible, enabled, without children and numbered 0.
            this.Id = source.Id;
            this.Name = source.Name;
            this.DisplayValue = source.DisplayValue;
            this.Condition = source.Condition;
            this.Message = source.Message;
            PropertyGridItemBase.ConditionCheckEvent += this.ConditionCheck;
        }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public virtual object Clone()
        {
            return new PropertyGridItemBase(this);
        }
        #endregion

        #region private method
        /// <summary>
        /// このクラスから派生したクラスの型を返す
        /// </summary>
        /// <returns></returns>
        static private Type[] GetKnownTypes()
        {
            // The data contract serializer accepts only these concrete types where
            // PropertyGridItemBase is declared, as in Children. An item with another type
            // argument, such as PropertyGridItemNumeric<double>, cannot pass through such a
            // member.
            Type[] types = {
                typeof(PropertyGridItemEnum<long>),
                typeof(PropertyGridItemEnum<ulong>),
                typeof(PropertyGridItemEnum<int>),
                typeof(PropertyGridItemEnum<uint>),
                typeof(PropertyGridItemEnum<short>),
                typeof(PropertyGridItemEnum<ushort>),
                typeof(PropertyGridItemEnum<byte>),
                typeof(PropertyGridItemEnum<sbyte>),
                typeof(PropertyGridItemEnum<float>),
                typeof(PropertyGridItemNumeric<long>),
                typeof(PropertyGridItemNumeric<ulong>),
                typeof(PropertyGridItemNumeric<int>),
                typeof(PropertyGridItemNumeric<uint>),
                typeof(PropertyGridItemNumeric<short>),
                typeof(PropertyGridItemNumeric<ushort>),
                typeof(PropertyGridItemNumeric<byte>),
                typeof(PropertyGridItemNumeric<sbyte>),
                typeof(PropertyGridItemNumeric<float>),
                typeof(PropertyGridItemBool),
                typeof(PropertyGridItemButton),
                typeof(PropertyGridItemMenu),
                typeof(PropertyGridItemString),
            };
            return types;
        }
        private void OnConditionCheck()
        {
            ConditionCheckEvent?.Invoke(this, null);
        }
        /// <summary>
        /// 条件値のチェック
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConditionCheck(object sender, EventArgs e)
        {
            if (Condition == null)
            {
                return;
            }

            // Only the row named by Condition.Id matters, and string.Equals(string) compares
            // ordinally and case-sensitively.
            if (sender is PropertyGridItemBase)
            {
                PropertyGridItemBase senderPropertyGridItemBase = (PropertyGridItemBase)sender;
                if (!senderPropertyGridItemBase.Id.Equals(this.Condition.Id))
                {
                    // senderとIdが一致しない場合はスルー
                    return;
                }

                switch (this.Condition.Action)
                {
                    case PropertyGridCondition.ChangeActions.Visiblity:
                        // Visibility follows a text comparison, so values of different types match
                        // when their ToString results agree. DecisionValue true against a sender
                        // value true gives "True" on both sides and shows the row, a sender value
                        // of false hides it, and two nulls also show it.
                        IsVisible = Condition.DecisionValue?.ToString() == senderPropertyGridItemBase.DisplayValue?.ToString();
                        break;
                    case PropertyGridCondition.ChangeActions.Enable:
                    default:
                        SampleProject.Model.Logs.P7Log.Print(SampleProject.Model.Logs.P7LogTypes.Abnormal
                                                           , "PropertyGridItemBase ConditionCheck:処理が未定義です。"
                                                           , 1);
                        break;

                }
            }
        }
        /// <summary>
        /// デシリアライズ完了時に呼ばれる関数(メソッド名は任意)
        /// </summary>
        /// <param name="sc"></param>
        [OnDeserialized]
        private void OnDeserialized(StreamingContext sc)
        {
            // IsVisible and IsEnabled are not data members, and the data contract serializer skips
            // constructors and field initializers, so without these lines both would read false
            // after loading. The event subscription made in the constructors is restored here for
            // the same reason.
            IsVisible = true;
            IsEnabled = true;
            PropertyGridItemBase.ConditionCheckEvent += this.ConditionCheck;
        }
        #endregion
    }
}
