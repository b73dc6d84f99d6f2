/*
 * Numeric property-grid row. DisplayValue holds the raw value of type T, while the editor works on
 * a scaled view, NumericValue = raw × Gradient, with raw limits and a bracketed unit appended to
 * the label.
 */
using System;
using System.Runtime.Serialization;

namespace SampleProject.UserControls.PropertyGrid
{
    /// <summary>
    /// PropertyGridで扱う数値のアイテム
    /// </summary>
    /// <typeparam name="T">型</typeparam>
    [DataContract(IsReference = true)]
    [Serializable]
    public class PropertyGridItemNumeric<T> : PropertyGridItemBase
    {
        public PropertyGridItemNumeric(string id, string name, T value, string unit, int decimalPlaces, double gradient, T[] limits, string message = "") : base(id, name, value, message)
        {
            this.DataType = DataTypes.Numeric;

            DecimalPlaces = decimalPlaces;
            // A gradient of zero or below is ignored and 1.0 is kept, which also keeps the
            // division in NumericValue's setter away from zero.
            if (0 < gradient)
            {
                this.Gradient = gradient;
            }
            // Index 0 is the lower and index 1 the upper limit, in raw units. With {0, 100} and
            // gradient 0.1, MinValue and MaxValue are 0 and 10.
            this.Limits = limits;
            // Unit "mm" becomes "[mm]" and turns the label "Length" into "Length[mm]".
            this.Name = name;

            if (!string.IsNullOrEmpty(unit))
            {
                // 単位情報が設定されている場合
                Unit = "[" + unit + "]";
                this.Name += Unit;
            }
        }
        /// <summary>
        /// インスタンスを複製する
        /// </summary>
        /// <param name="source">元のオブジェクト</param>
        protected PropertyGridItemNumeric(PropertyGridItemNumeric<T> source) : base(source)
        {
            this.DataType = DataTypes.Numeric;

            this.DecimalPlaces = source.DecimalPlaces;
            this.Gradient = source.Gradient;
            this.Limits = source.Limits;
            this.Unit = source.Unit;
            // The source Name already ends with the unit, so it is copied unchanged rather than
            // rebuilt.
            this.Name = source.Name;
        }
        /// <summary>
        /// 表示値
        /// </summary>
        public double NumericValue
        {
            get
            {
                // Raw 25 with gradient 0.1 reads 2.5, and a null DisplayValue reads 0.
                return Convert.ToDouble(DisplayValue) * Gradient;
            }
            set
            {
                // Writing 3.0 with gradient 0.1 stores 30.0, and from then on DisplayValue holds a
                // boxed double rather than a T.
                DisplayValue = value / Gradient;
                OnPropertyChanged(() => NumericValue);
            }
        }
        /// <summary>
        /// 補正係数
        /// </summary>
        [DataMember]
        public double Gradient { get; private set; } = 1.0;
        /// <summary>
        /// 補正係数を乗算した単位
        /// </summary>
        [DataMember]
        public string Unit { get; private set;}
        /// <summary>
        /// 数値制限の最小値。
        /// 補正済み
        /// </summary>
        public double MinValue { get => Convert.ToDouble(Limits[0]) * Gradient; }
        /// <summary>
        /// 数値制限の最大値。
        /// 補正済み
        /// </summary>
        public double MaxValue { get => Convert.ToDouble(Limits[1]) * Gradient; }
        /// <summary>
        /// 上限・下限値
        /// 補正前
        /// </summary>
        [DataMember]
        public T[] Limits { get; private set; } = new T[2];
        /// <summary>
        /// 少済点以下の有効桁数
        /// </summary>
        [DataMember]
        public int DecimalPlaces { get; private set; }
        /// <summary>
        /// 複製する
        /// </summary>
        /// <returns>Clone</returns>
        public override object Clone()
        {
            return new PropertyGridItemNumeric<T>(this);
        }
    }
}
