/*
 * Plain text property-grid row. The string is stored as DisplayValue and the row selects the
 * string template; the copy constructor sets DataType again so clones keep it.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱う文字列のアイテム
    /// </summary>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemString : PropertyGridItemBase
    {
        /// <summary>
        /// A null value raises no change during construction, since DisplayValue already starts
        /// null.
        /// </summary>
        public PropertyGridItemString(string id, string name, string value, string message = "") : base(id, name, value, message)
        {
            this.DataType = DataTypes.String;
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemString(PropertyGridItemString source) : base(source)
        {
            this.DataType = DataTypes.String;
        }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemString(this);
        }
    }
}
