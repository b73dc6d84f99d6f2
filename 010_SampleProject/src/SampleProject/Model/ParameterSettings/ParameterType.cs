namespace SampleProject.Model.ParameterSettings
{
    /// <summary>
    /// パラメータタイプ
    /// </summary>
    public enum ParameterType
    {
        /// <summary>
        /// パラメータタイプ無し
        /// </summary>
        INVALID = 0,
        /// <summary>
        /// ユーザーパラメータ
        /// </summary>
        USER = 1 << 0,
        /// <summary>
        /// システムパラメータ
        /// </summary>
        SYSTEM = 1 << 1,
        /// <summary>
        /// オブジェクトパラメータ
        /// </summary>
        OBJECT = 1 << 2,
        /// <summary>
        /// ジェネリックパラメータ
        /// </summary>
        GENERIC = 1 << 3,
        /// <summary>
        /// 指定なし
        /// </summary>
        ALL = 1 << 7
    }
}
