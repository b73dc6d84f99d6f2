namespace SampleProject.ViewModel.SettingCommon
{
    /// <summary>
    /// What a page compares its values against: another column, the default values, or the default
    /// values of the typical model.
    /// </summary>
    public enum ComparisonMode
    {
        None,
        Column,
        DefaultValue,
        DefaultValueOfTypicalValue,
    }
    /// <summary>
    /// Each comparison target has a plain form and a filtered form, so a caller chooses both the
    /// target and whether to apply the filter.
    /// </summary>
    public enum ComparisonType
    {
        /// <summary>
        /// 比較なし
        /// </summary>
        None,
        /// <summary>
        /// 全体と列間パラメータの比較
        /// </summary>
        DiffOtherColumnParameter,
        /// <summary>
        /// 全体と列間パラメータの比較、フィルター適用
        /// </summary>
        DiffOtherColumnParameterWithFilter,

        /// <summary>
        /// 全体とモデル適合パラメータの比較
        /// </summary>
        DiffFactoryDefaultValue,
        /// <summary>
        /// 全体とモデル適合パラメータの比較、フィルター適用
        /// </summary>
        DiffFactoryDefaultValueWithFilter,

        /// <summary>
        /// 全体と代表値パラメータの比較
        /// </summary>
        DiffFactoryDefaultValueOfTypicalModel,
        /// <summary>
        /// 全体と代表値パラメータの比較、フィルター適用
        /// </summary>
        DiffFactoryDefaultValueWithFilterOfTypicalModel,
    }
}
