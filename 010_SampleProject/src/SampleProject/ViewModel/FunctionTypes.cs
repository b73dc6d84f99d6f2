namespace SampleProject.ViewModel
{
    /// <summary>
    /// Function types
    /// </summary>
    public enum FunctionTypes
    {
        /// <summary> パラメータ設定</summary>
        ParamererSetting = 0,

        /// <summary> パラメータ設定(MainWindowVmでの名前)</summary>
        ParameterSetting = ParamererSetting,

        /// <summary> ユーザーパラメータ設定(MainWindowVmでの名前)</summary>
        UserParameterSetting = ParamererSetting,

        /// <summary> モニタ</summary>
        Monitor,

        /// <summary> ロギング</summary>
        Logging,

        /// <summary>チューニング</summary>
        Adjustment,

        /// <summary> 機器情報 </summary>
        DeviceInfo,
    }
}
