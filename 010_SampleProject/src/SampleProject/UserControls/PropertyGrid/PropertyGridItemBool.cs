/*
 * Boolean property-grid row. It stores the bool as DisplayValue and carries a map from true and
 * false to the text shown for each, defaulting to "True" and "False".
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱うboolのアイテム
    /// </summary>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemBool : PropertyGridItemBase
    {
        public PropertyGridItemBool(string id, string name, bool value, Dictionary<bool, string> valueNames = null, string message = "") : base(id, name, value, message)
        {
            this.DataType = DataTypes.Bool;

            // valueNamesがnullが、Countが2以外の場合、ここでは無視。
            // 値の妥当性チェックはここではなく、UserContollerに含めた方がいいので、
            // ここではデフォルト値("True", "False")を使用する。
            if (valueNames != null && valueNames.Count == 2)
            {
                // A bool-keyed dictionary with exactly two entries necessarily holds both keys, so
                // the count test guarantees that lookups for either value succeed.
                ValueNames = valueNames;
            }
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemBool(PropertyGridItemBool source) : base(source)
        {
            this.DataType = DataTypes.Bool;
            // The clone refers to the same dictionary object as the source.
            this.ValueNames = source.ValueNames;
        }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemBool(this);
        }
        [DataMember]
        public Dictionary<bool, string> ValueNames { get; private set; } = new Dictionary<bool, string>() { { true, "True" }, { false, "False" } };

    }
}
