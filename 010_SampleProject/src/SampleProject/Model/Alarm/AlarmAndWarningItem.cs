/*
 * One alarm or warning prepared for display, with its name, detail text, remedies and incidental
 * information. Both collections start out empty rather than null, and the incidental list is
 * observable so the UI can follow changes.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// 表示するアラームまたはワーニングの1件（名前、詳細、対処法、異常付帯情報）
    /// </summary>
    public class AlarmAndWarningItem
    {
        /// <summary>アラームか（偽ならワーニング）</summary>
        public bool IsTypeAlarm { get; set; }

        /// <summary>アラームのID（データベース）</summary>
        public int AlarmId { get; set; }

        /// <summary>ワーニング番号</summary>
        public byte WarningNo { get; set; }

        public string Name { get; set; }

        public string Detail { get; set; }

        /// <summary>対処法</summary>
        public List<SolutionInfo> Solutions { get; set; } = new List<SolutionInfo>();

        /// <summary>異常付帯情報</summary>
        public ObservableCollection<IncidentalItem> IncidentalItemList { get; set; } = new ObservableCollection<IncidentalItem>();
    }
}
