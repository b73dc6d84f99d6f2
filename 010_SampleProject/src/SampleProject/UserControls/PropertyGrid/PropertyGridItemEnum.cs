/*
 * Drop-down property-grid row over values of type T. Items lists name/value pairs, DisplayValue
 * holds the chosen raw value, and SelectedItem maps between the two by comparing values as text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱うドロップダウンリストのアイテム
    /// </summary>
    /// <typeparam name="T">型</typeparam>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemEnum<T> : PropertyGridItemBase
    {
        /// <summary>
        /// ドロップダウンリストのコンボボックスの項目
        /// </summary>
        [Serializable]
        public struct TComboBoxItem
        {
            [DataMember]
            public string Name { get; private set; }
            [DataMember]
            public T Value { get; private set; }

            public TComboBoxItem(string name, T value)
            {
                this.Name = name;
                this.Value = value;
            }
            /// <summary>
            /// このインスタンスの名称を文字列として返す
            /// </summary>
            /// <returns>インスタンスの名称を含む文字列</returns>
            public override string ToString()
            {
                // A combo box without a template or display path shows items through ToString, so
                // this yields the label.
                return Name;
            }
        }
        public PropertyGridItemEnum(string id, string name, T value, List<TComboBoxItem> comboBoxItems, string message = "") : base(id, name, value, message)
        {
            this.DataType = DataTypes.Enum;
            this.Items = comboBoxItems;
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemEnum(PropertyGridItemEnum<T> source) : base(source)
        {
            this.DataType = DataTypes.Enum;
            // The clone shares the same Items list object.
            this.Items = source.Items;
        }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemEnum<T>(this);
        }
        /// <summary>
        /// 項目
        /// </summary>
        [DataMember]
        public List<TComboBoxItem> Items { get; private set; }
        /// <summary>
        /// 選択中アイテム
        /// </summary>
        public TComboBoxItem SelectedItem
        {
            // Matching by text lets values of different boxed types still match: DisplayValue 1
            // against items ("Low", 0) and ("High", 1) selects "High". With no match the default
            // struct is returned (Name null, Value default(T)), and a null DisplayValue makes the
            // getter throw.
            get { return Items.FirstOrDefault(item => item.Value.ToString() == DisplayValue.ToString()); }
            set
            {
                // Goes through DisplayValue so a selection also triggers condition checks in
                // dependent rows.
                DisplayValue = value.Value;
                OnPropertyChanged(() => SelectedItem);
            }
        }
    }
}
