namespace SampleProject.ViewModel.Pages
{
    /// <summary>A7 ゲインチューニング ページ種別</summary>
    public enum A7GainTuningPageTypes
    {
        /// <summary>計測</summary>
        Measurement,

        /// <summary>周波数特性</summary>
        FrequencyCharacteristic
    }
}
