namespace SampleProject.Model.Entity.ParameterSettings
{
    /// <summary>
    /// Objects情報を保持するエンティティです。
    /// </summary>
    public class ObjectsEntity
    {
        /// <summary>
        /// オブジェクトコード を取得または設定します。
        /// </summary>
        public string ObjectCode { get; set; }
        /// <summary>
        /// インデックス を取得または設定します。
        /// </summary>
        public string ObjectIndex { get; set; }
        /// <summary>
        /// サブインデックス を取得または設定します。
        /// </summary>
        public string ObjectSubIndex { get; set; }
        /// <summary>
        /// オブジェクト名 を取得または設定します。
        /// </summary>
        public string ObjectName { get; set; }
        /// <summary>
        /// データ型 を取得または設定します。
        /// </summary>
        public string ObjectDataType { get; set; }
        /// <summary>
        /// リードオンリ設定 を取得または設定します。
        /// </summary>
        public int ObjectReadOnly { get; set; }
        /// <summary>
        /// パラメータIDリスト を取得または設定します。
        /// </summary>
        public string ParameterIds { get; set; }

        /// <summary>
        /// メーカー使用領域フラグ を取得または設定します。
        /// </summary>
        public int IsManufacturesUse { get; set; }
    }
}
