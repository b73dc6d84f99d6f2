/*
 * Turns a rate list row into its decimal value by dividing its stored integer by its divisor.
 */
using SampleProject.Model.Entity;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// レートリスト項目のクラスです。
    /// </summary>
    public class RateListItemInfo
    {
        /// <summary>
        /// RateListItemInfoクラスのインスタンスを初期化します。
        /// </summary>
        /// <param name="entity"></param>
        public RateListItemInfo(RateListItemsEntity entity)
        {
            // Dividing as decimals keeps the fraction, for example 5 / 10 gives 0.5 rather than 0.
            // A DivisionValue of 0 throws DivideByZeroException.
            Value = decimal.Parse(entity.Value.ToString()) / decimal.Parse(entity.DivisionValue.ToString());
        }

        /// <summary>
        /// 値を取得、設定します。
        /// </summary>
        public decimal Value { get; set; }
    }
}
