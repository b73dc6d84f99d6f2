/*
 * Holds an amp's alarm history, simultaneous alarm bit pairs and warning state in arrays created
 * up front. Decoders such as ComGetCurrentStatus fill these arrays in place instead of replacing
 * them, so their lengths are fixed at construction.
 */
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.Alarm
{
    /// <summary>
    /// アンプのアラーム履歴・同時発生アラーム・ワーニングの状態
    /// </summary>
    public class AlarmAndWarningsInfo
    {
        /// <summary>アラーム履歴の既定の長さ（現在のアラーム＋履歴30件）</summary>
        public const int DefaultAlarmListLength = 31;

        /// <summary>同時発生アラームの既定の長さ</summary>
        public const int DefaultSimultaneousAlarmListLength = 4;

        /// <summary>
        /// The default size is 31 alarm entries and 4 simultaneous pairs.
        /// </summary>
        public AlarmAndWarningsInfo()
            : this(DefaultAlarmListLength, DefaultSimultaneousAlarmListLength)
        {
        }

        /// <summary>
        /// Each slot gets its own object, so decoders can write fields without null checks. A
        /// length of 0 gives an empty array, and a negative length makes Enumerable.Range throw.
        /// </summary>
        public AlarmAndWarningsInfo(int alarmListLength, int simultaneousAlarmListLength)
        {
            this.AlarmList = Enumerable.Range(0, alarmListLength).Select(_ => new AlarmInfo()).ToArray();
            this.SimultaneousAlarmList = Enumerable.Range(0, simultaneousAlarmListLength).Select(_ => new SimultaneousAlarmInfo()).ToArray();
        }

        /// <summary>アラーム（0 が現在のアラーム、1～ が履歴）</summary>
        public AlarmInfo[] AlarmList { get; set; }

        /// <summary>同時発生アラーム</summary>
        public SimultaneousAlarmInfo[] SimultaneousAlarmList { get; set; }

        /// <summary>現在のワーニング番号（0 はなし）</summary>
        public byte CurrentWarning { get; set; }

        /// <summary>ワーニングのビット（32ビットずつ）</summary>
        public int[] WarningFlg { get; set; } = new int[1];

        /// <summary>ワーニングのビット（拡張、32ビットずつ）</summary>
        public int[] WarningFlg2 { get; set; } = new int[1];

        /// <summary>
        /// アラーム1件
        /// </summary>
        public class AlarmInfo
        {
            /// <summary>
            /// ComGetCurrentStatus fills these three fields from single bytes, so values written
            /// there range from 0 to 255.
            /// </summary>
            public int AlarmNoMain { get; set; }
            public int AlarmNoSub { get; set; }
            public int AlarmNoFactor { get; set; }
            /// <summary>発生時刻（タイムスタンプ）</summary>
            public ulong AlarmOccurTime { get; set; }
            /// <summary>発生時のタイムスタンプ（A7）</summary>
            public ulong TimeStamp { get; set; }
            /// <summary>発生時の通電時間</summary>
            public uint Time { get; set; }
            public uint PowerOnAccrualDetailTime { get; set; }
            public uint PowerOnAccrualDetailCount { get; set; }
            public uint RecoveryDetailTime { get; set; }
            public uint RecoveryDetailCount { get; set; }
            /// <summary>異常付帯情報</summary>
            public List<IncidentalItem> IncidentalItemList { get; set; } = new List<IncidentalItem>();
        }

        /// <summary>
        /// 同時発生アラームのビット（ソフト32ビット、ハード32ビット）
        /// </summary>
        public class SimultaneousAlarmInfo
        {
            /// <summary>
            /// Both are 32-bit masks; ComGetCurrentStatus reads each from 4 reply bytes, soft first
            /// and hard second.
            /// </summary>
            public int SoftErr { get; set; }
            public int HardErr { get; set; }
        }
    }
}
