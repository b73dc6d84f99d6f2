namespace SampleProject.Model.Entity.Monitor
{
    /// <summary>
    /// Monitor > Graph サンプリング周期エンティティのクラスです。
    /// </summary>
    public class SamplingCycleEntity
    {
        /// <summary>
        /// IDを取得、設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 名前を取得、設定します。
        /// </summary>
        public string Name { get; set; }

        /// <summary>
        /// サイクル値を取得、設定します。
        /// </summary>
        public int Cycle { get; set; }
    }
}
