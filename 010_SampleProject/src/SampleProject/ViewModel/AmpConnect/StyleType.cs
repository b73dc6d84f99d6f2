namespace SampleProject.ViewModel.AmpConnect
{
    /// <summary>
    /// StyleType
    /// </summary>
    public enum StyleType
    {
        /// <summary>
        /// 機器
        /// </summary>
        Device,

        /// <summary>
        /// 通信ポート
        /// </summary>
        ComPort
    };
}
