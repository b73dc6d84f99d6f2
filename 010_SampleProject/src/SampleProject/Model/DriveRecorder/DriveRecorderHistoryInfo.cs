namespace SampleProject.Model.DriveRecorder
{
    /// <summary>
    /// ドライブレコーダの履歴1件
    /// </summary>
    public class DriveRecorderHistoryInfo
    {
        /// <summary>表示対象か</summary>
        public bool IsEnable { get; set; }

        /// <summary>履歴名</summary>
        public string DisplayName { get; set; }

        /// <summary>履歴の波形データ</summary>
        public DriveRecorderWaveGraphicData DriveRecorderWaveGraphicData { get; set; }
    }
}
