/*
 * Property-grid row of DataType Menu that carries only id, name and message. Its DisplayValue
 * stays null, and clones keep the Menu type through the copy constructor.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱うメニューのアイテム
    /// </summary>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemMenu : PropertyGridItemBase
    {
        /// <summary>
        /// Passing null as the value means no change notification or condition broadcast is raised
        /// during construction.
        /// </summary>
        public PropertyGridItemMenu(string id, string name, string message = "") : base(id, name, null, message)
        {
            this.DataType = DataTypes.Menu;
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemMenu(PropertyGridItemMenu source) : base(source)
        {
            this.DataType = DataTypes.Menu;
        }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemMenu(this);
        }
    }
}
