/*
 * Holds one alarm or warning row as plain settable properties, with name and detail text for each
 * language kept side by side and a list of remedies attached. Name and Detail store nothing
 * themselves. Each read passes this object and the property name to
 * LanguageSettings.GetEntityCulturizeValue and casts the result to string, so both properties
 * always reflect what that lookup returns at the moment of the read.
 */
using System.Collections.Generic;
using SampleProject.Model.Language;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// データベースのアラーム・ワーニングの1行（番号、ビット位置、名前、詳細、対処法）。
    /// 表 Alarms と Warnings の列を同じ名前のプロパティに読む。
    /// </summary>
    public class DeviceNotificationItem
    {
        public int Id { get; set; }
        public int AlarmId { get; set; }
        public int AlarmMainNo { get; set; }
        public int AlarmSubNo { get; set; }
        public int AlarmSubSubNo { get; set; }
        /// <summary>ワーニング番号（16進の文字列）</summary>
        public string WarningNo { get; set; }
        /// <summary>アラーム・ワーニングのビット位置（負は割当なし）</summary>
        public int Bit { get; set; } = -1;
        public string NameJA { get; set; }
        public string NameEN { get; set; }
        public string NameZH { get; set; }
        public string NameKO { get; set; }
        public string DetailJA { get; set; }
        public string DetailEN { get; set; }
        public string DetailZH { get; set; }
        public string DetailKO { get; set; }

        /// <summary>現在の言語の名前</summary>
        public string Name => (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(this.Name));

        /// <summary>現在の言語の詳細</summary>
        public string Detail => (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(this.Detail));

        /// <summary>対処法</summary>
        public List<SolutionInfo> Solutions { get; set; } = new List<SolutionInfo>();
    }
}
