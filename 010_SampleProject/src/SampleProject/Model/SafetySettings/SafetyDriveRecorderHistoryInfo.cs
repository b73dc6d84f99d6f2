namespace SampleProject.Model.SafetySettings
{    
    /// <summary>
    /// 安全ドライブレコーダフック一覧情報格納用クラス
    /// </summary>
    public class SafetyDriveRecorderHistoryInfo
    {
        /// <summary>
        /// hook一覧用ドライブレコーダの時間格納用
        /// </summary>
        public string SampleTriggerTime { get; set; }

        /// <summary>
        /// hook一覧用ドライブレコーダの原因格納用
        /// </summary>
        public string SampleEventName { get; set; }

        /// <summary>
        /// hook一覧用ドライブレコーダの選択状態
        /// </summary>
        public bool IsChecked { get; set; }

        /// <summary>
        /// 安全ドライブレコーダhook一覧用クラスイニシャライズ
        /// </summary>
        /// <param name="triggerTime">ドライブレコーダの時間</param>
        /// <param name="eventName">ドライブレコーダの原因</param>
        /// <param name="isChecked">ドライブレコーダの現在の選択状態</param>
        public SafetyDriveRecorderHistoryInfo(string triggerTime, string eventName, bool isChecked)
        {
            // All values are stored as given; the time is held as text and not parsed.
            SampleTriggerTime = triggerTime;
            SampleEventName = eventName;
            IsChecked = isChecked;
        }
    }
}
