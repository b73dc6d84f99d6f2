namespace SampleProject.Model.Entity
{
    /// <summary>
    /// パラメータ分類のエンティティクラスです。
    /// </summary>
    public class ParameterCategoriesEntity
    {
        /// <summary>
        /// パラメータの分類IDを取得、設定します。
        /// </summary>
        public int ParameterCategoryId { get; set; }

        /// <summary>
        /// パラメータの分類名を取得、設定します。
        /// </summary>
        public string ParameterCategoryName { get; set; }
    }
}
