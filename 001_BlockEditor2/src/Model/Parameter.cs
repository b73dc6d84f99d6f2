namespace BlockEditor2.Model
{
    /// <summary>ホーミングパラメータクラス</summary>
    public class Parameter
    {
        /// <summary>値</summary>
        public int Value { get; set; }
        /// <summary>パラメータ情報</summary>
        public ParametersConfig Config { get; set; }
    }
}
