/*
 * Property-grid row that shows a button. It holds no value: DisplayValue stays null, so
 * construction raises no change. It exposes the DelegateCommand to run on click.
 */
using SolveRex.ViewModel;
using System;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱うボタンのアイテム
    /// </summary>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemButton : PropertyGridItemBase
    {
        public PropertyGridItemButton(string id, string name, DelegateCommand command, string message = "") : base(id, name, null, message)
        {
            this.DataType = DataTypes.Button;
            this.ClickCommand = command;
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemButton(PropertyGridItemButton source) : base(source)
        {
            this.DataType = DataTypes.Button;
            // The clone shares the same command object. ClickCommand is not a data member, so it
            // is null after deserialization and must be assigned again.
            this.ClickCommand = source.ClickCommand;
        }
        /// <summary>
        /// クリック処理コマンド
        /// </summary>
        public DelegateCommand ClickCommand { get; set; }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemButton(this);
        }
    }
}
