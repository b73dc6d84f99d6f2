namespace SampleProject.Model.Entity
{
    /// <summary>
    /// 画面情報エンティティのクラスです。
    /// </summary>
    public class ViewsEntity
    {
        /// <summary>
        /// 画面IDを取得、設定します。
        /// </summary>
        public int ViewId { get; set; }

        /// <summary>
        /// 画面のパスを取得、設定します。
        /// </summary>
        public string ViewPath { get; set; }
    }
}
