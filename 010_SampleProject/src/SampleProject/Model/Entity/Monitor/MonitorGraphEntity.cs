namespace SampleProject.Model.Entity.Monitor
{
    /// <summary>
    /// Monitor > Graph モニタエンティティのクラスです。
    /// </summary>
    public class MonitorGraphEntity
    {
        /// <summary>
        /// IDを取得、設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// キーを取得、設定します。
        /// </summary>
        public string Key { get; set; }
    }
}
