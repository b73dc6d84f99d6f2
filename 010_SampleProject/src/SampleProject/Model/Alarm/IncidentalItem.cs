/*
 * Carries a definition's id, name, unit, order and scale together with the raw Value read for it.
 * Neither constructor sets Value, so it stays 0 until assigned.
 */
namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// 異常付帯情報の1項目（定義と、アンプから読んだ値）
    /// </summary>
    public class IncidentalItem
    {
        public IncidentalItem()
        {
        }

        /// <summary>
        /// Leaves Value at 0; it has to be assigned once the amplifier's value is known.
        /// </summary>
        public IncidentalItem(int id, string name, string unit, int viewOrder, double scaling)
        {
            this.Id = id;
            this.Name = name;
            this.Unit = unit;
            this.ViewOrder = viewOrder;
            this.Scaling = scaling;
        }

        public int Id { get; set; }
        public string Name { get; set; }
        public string Unit { get; set; }
        /// <summary>表示順（負は表示しない）</summary>
        public int ViewOrder { get; set; }
        /// <summary>表示値＝値×倍率</summary>
        public double Scaling { get; set; } = 1;
        /// <summary>アンプから読んだ値</summary>
        public long Value { get; set; }
    }
}
