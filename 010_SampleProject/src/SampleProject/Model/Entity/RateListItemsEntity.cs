namespace SampleProject.Model.Entity
{
    /// <summary>
    /// レートリスト項目エンティティのクラスです。
    /// </summary>
    public class RateListItemsEntity
    {
        /// <summary>
        /// レートリストIDを取得、設定します。
        /// </summary>
        public int RateListId { get; set; }

        /// <summary>
        /// 値を取得、設定します。
        /// </summary>
        public int Value { get; set; }

        /// <summary>
        /// 除算値を取得、設定します。
        /// </summary>
        public int DivisionValue { get; set; }
    }
}
