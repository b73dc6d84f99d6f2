/*
 * Copies one incidental-data definition out of ErrorAdditionalInformationEntity into an item with
 * setters, so Name and Unit can be rewritten later without touching the entity.
 */
using SampleProject.Model.Entity.Alarm;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// 異常付帯情報の定義（データベースの ErrorAdditionalInformation の行。名前と単位はモータ種別で置き換えられる）
    /// </summary>
    public class ErrorAdditionalInformationItem
    {
        /// <summary>
        /// Each of the seven values is read once here, so later changes to the entity do not reach
        /// this item.
        /// </summary>
        public ErrorAdditionalInformationItem(ErrorAdditionalInformationEntity entity)
        {
            this.Id = entity.Id;
            this.Name = entity.Name;
            this.Unit = entity.Unit;
            this.Size = entity.Size;
            this.Scaling = entity.Scaling;
            this.IsMakerMode = entity.IsMakerMode;
            this.ViewOrder = entity.ViewOrder;
        }

        public int Id { get; set; }
        public string Name { get; set; }
        public string Unit { get; set; }
        /// <summary>データのバイト数</summary>
        public int Size { get; set; }
        /// <summary>表示値＝値×倍率</summary>
        public double Scaling { get; set; }
        /// <summary>メーカーモードだけの項目か</summary>
        public bool IsMakerMode { get; set; }
        /// <summary>表示順（負は表示しない）</summary>
        public int ViewOrder { get; set; }
    }
}
