/*
 * Plain data holders for a monitoring run. MonitorMeasuredData collects a time series of
 * MonitorAmpState samples, start/end intervals for offline and alarm periods, an int-to-int table
 * and a list of bytes. ClearData lets the same object be reused for another run.
 */
using CyleVik.Models;
using System.Collections.Generic;

namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// モニタ情報
    /// </summary>
    public class MonitorAmpState
    {
        /// <summary>
        /// サンプリングインデックス
        /// </summary>
        public int Time { get; set; }

        /// <summary>
        /// ステータス
        /// </summary>
        public AmpState State { get; set; }

        /// <summary>
        /// 拡張論理信号情報
        /// </summary>
        public ExtendLogicalSignals SignalState { get; set; }
    }

    /// <summary>
    /// モニタ測定データ
    /// </summary>
    public class MonitorMeasuredData
    {
        /// <summary>
        /// サンプリングタイム
        /// </summary>
        public int SamplingCycle { get; set; }

        /// <summary>
        /// 取得データ更新周期
        /// </summary>
        public int RealAmpStateDataCount { get; set; }

        /// <summary>
        /// 取得データ保存先
        /// </summary>
        public int StateStartIndex { get; set; }

        /// <summary>
        /// 時系列情報（位置・速度・トルク情報）
        /// </summary>
        public List<MonitorAmpState> MonitorAmpStateList { get; set; } = new List<MonitorAmpState>();

        /// <summary>
        /// 時系列情報（オフライン情報）
        /// </summary>
        public List<AmpStateTerm> OfflineTermList { get; set; } = new List<AmpStateTerm>();

        /// <summary>
        /// 時系列情報（アラーム情報）
        /// </summary>
        public List<AmpStateTerm> AlarmTermList { get; set; } = new List<AmpStateTerm>();

        public Dictionary<int, int> OffsetValues { get; set; } = new Dictionary<int, int>();

        public List<byte> HighLowCountTarget { get; set; } = new List<byte>();

        /// <summary>
        /// Both bounds start at -1, so a bound that was never assigned still reads -1. IsTermEnd
        /// starts as false.
        /// </summary>
        public class AmpStateTerm
        {
            public int  StartValue { get; set; } = -1;
            public int  EndValue   { get; set; } = -1;
            public bool IsTermEnd  { get; set; }
        }

        /// <summary>
        /// Adds a separate int-to-int map to each start/end pair.
        /// </summary>
        public class OffsetTerm : AmpStateTerm
        {
            public Dictionary<int, int> CommandValues { get; set; } = new Dictionary<int, int>();
        }

        /// <summary>
        /// Clears the lists and the dictionary in place, so any reference held elsewhere sees them
        /// empty. SamplingCycle is left unchanged.
        /// </summary>
        public void ClearData()
        {
            RealAmpStateDataCount = 0;
            StateStartIndex       = 0;
            MonitorAmpStateList.Clear();
            OfflineTermList.Clear();
            AlarmTermList.Clear();
            OffsetValues.Clear();
            HighLowCountTarget.Clear();
        }
    }
}
