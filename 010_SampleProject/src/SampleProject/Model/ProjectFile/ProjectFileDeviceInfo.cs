/*
 * Describes one device entry of a project file. It holds identity strings, connection and protocol
 * settings, warning bits, counters kept as text, parameter and alarm lists, a wave graph setting
 * and version info. It also holds grouped child entries of the same type. The Children list makes
 * the data a tree, and Equals recurses through it. Equals checks the scalar members, then the
 * warning array, then each nested list or object, logging a label for the first difference found.
 * It serves to confirm that an entry came through a save and load round trip unchanged.
 */
using System.Runtime.Serialization;
using System.Collections.Generic;
using SampleProject.Types.Enums;
using SampleProject.Model.Logs;
using System.Linq;

namespace SampleProject.Model.ProjectFile
{
    /// <summary>
    /// <para>プロジェクトファイルに保存するデータのクラス</para>
    /// </summary>
    [System.Serializable]
    [DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    public class ProjectFileDeviceInfo
    {
        /// <summary>
        /// <para>アンプ情報の一覧でのシーケンスNO</para>
        /// </summary>
        [DataMember()]
        public int SequenceNo { get; set; }

        /// <summary>
        /// <para>シリーズ名</para>
        /// <para>例：アーカイブフォルダ名などで使用する係列名</para>
        /// </summary>
        [DataMember()]
        public string SeriesName { get; set; }

        /// <summary>
        /// <para>ニックネーム</para>
        /// <para>例：軸PT1</para>
        /// </summary>
        [DataMember()]
        public string NickName { get; set; }

        /// <summary>
        /// <para>プロダクトNO</para>
        /// <para>例：MADLN35SE</para>
        /// </summary>
        [DataMember()]
        public string ProductNo { get; set; }

        /// <summary>
        /// <para>シリアルNO</para>
        /// <para>例：000CA4012907E00046033023</para>
        /// </summary>
        [DataMember()]
        public string SerialNo { get; set; }

        /// <summary>
        /// <para>ワーニング情報</para>
        /// <para>例：3bit目は緊急停止ワーニング</para>
        /// </summary>
        [DataMember()]
        public int[] WarningFlg { get; set; } = new int[4] { 0x00, 0x00, 0x00, 0x00 };

        /// <summary>
        /// <para>展開状態</para>
        /// </summary>
        [DataMember()]
        public bool IsExpanded { get; set; }

        /// <summary>
        /// <para>選択状態</para>
        /// </summary>
        [DataMember()]
        public bool IsSelected { get; set; }

        /// <summary>
        /// <para>通信のインターフェース</para>
        /// </summary>
        [DataMember()]
        public ConnectionTypes ConnectionType { get; set; }

        /// <summary>
        /// <para>CPU1 バージョンの日付</para>
        /// </summary>
        [DataMember()]
        public string CPU1Version { get; set; } = string.Empty;

        /// <summary>
        /// <para>CPU2 バージョンの日付</para>
        /// </summary>
        [DataMember()]
        public string CPU2Version { get; set; } = string.Empty;

        /// <summary>
        /// <para>CPU1 Revision</para>
        /// </summary>
        [DataMember()]
        public string CPU1Revision { get; set; } = string.Empty;

        /// <summary>
        /// <para>分解能</para>
        /// </summary>
        [DataMember()]
        public string Resolution { get; set; } = string.Empty;

        /// <summary>
        /// <para>アンプ通算通電時間</para>
        /// </summary>
        [DataMember()]
        public string PowerOnTime { get; set; } = string.Empty;

        /// <summary>
        /// <para>アンプ内温度</para>
        /// </summary>
        [DataMember()]
        public string AmplifierTemperature { get; set; } = string.Empty;

        /// <summary>
        /// <para>突入抵抗リレー動作回数</para>
        /// </summary>
        [DataMember()]
        public string InrushResistanceRelay { get; set; } = string.Empty;

        /// <summary>
        /// <para>DBリレーON回数</para>
        /// </summary>
        [DataMember()]
        public string DbRelay { get; set; } = string.Empty;

        /// <summary>
        /// <para>FAN総稼働時間</para>
        /// </summary>
        [DataMember()]
        public string FanOperatingTime { get; set; } = string.Empty;

        /// <summary>
        /// <para>FAN積算時間</para>
        /// </summary>
        [DataMember()]
        public string IntegratedFanLife { get; set; } = string.Empty;

        /// <summary>
        /// <para>コンデンサ積算時間</para>
        /// </summary>
        [DataMember()]
        public string IntegratedCapacitorLife { get; set; } = string.Empty;

        /// <summary>
        /// <para>グループ化されたアンプ情報</para>
        /// </summary>
        [DataMember()]
        public List<ProjectFileDeviceInfo> Children { get; set; }

        /// <summary>
        /// <para>パラメータ設定情報</para>
        /// </summary>
        [DataMember()]
        public List<DeviceInformation.ParameterSetting> Parameters { get; set; }

        /// <summary>
        /// <para>即時アラーム情報</para>
        /// </summary>
        [DataMember()]
        public List<Alarm.AlarmAndWarningsInfo.AlarmInfo> AlarmAndWarnings { get; set; }

        /// <summary>
        /// <para>同時発生アラーム情報</para>
        /// </summary>
        [DataMember()]
        public List<Alarm.AlarmAndWarningsInfo.SimultaneousAlarmInfo> SimultaneousAlarms { get; set; }

        /// <summary>
        /// <para>即時情報（Warning）のインデックス</para>
        /// </summary>
        [DataMember()]
        public byte CurrentWarning { get; set; }

        /// <summary>
        /// <para>波形グラフの表示条件</para>
        /// </summary>
        [DataMember()]
        public WaveGraphic.WaveGraphicParameter WaveGraphicParameter { get; set; }

        /// <summary>
        /// <para>プロトコル</para>
        /// <para>Bitが1になっていると存在する</para>
        /// </summary>
        [DataMember()]
        public ProtocolTypes ProtocolType { get; set; }

        /// <summary>
        /// <para>アンプ バージョン情報</para>
        /// </summary>
        [DataMember()]
        public ServoAmpVersionInfo AmpVersionInfo { get; set; }

        /// <summary>
        /// Called from ProjectFile.Equals for each DeviceData index, and from itself for each child
        /// entry.
        /// </summary>
        public override bool Equals(object obj)
        {
            // Null or another type fails the cast and returns false at the end, with no log line.
            var co = obj as ProjectFileDeviceInfo;

            if (co != null)
            {
                //プリミティブ型の比較
                if (this.SequenceNo != co.SequenceNo
                    || this.SeriesName != co.SeriesName
                    || this.NickName != co.NickName
                    || this.ProductNo != co.ProductNo
                    || this.SerialNo != co.SerialNo
                    || this.ConnectionType != co.ConnectionType
                    || this.CurrentWarning != co.CurrentWarning
                    || this.CPU1Version != co.CPU1Version
                    || this.CPU2Version != co.CPU2Version
                    || this.CPU1Revision != co.CPU1Revision
                    || this.Resolution != co.Resolution
                    || this.ProtocolType != co.ProtocolType
                    || this.PowerOnTime != co.PowerOnTime
                    || this.AmplifierTemperature != co.AmplifierTemperature
                    || this.InrushResistanceRelay != co.InrushResistanceRelay
                    || this.DbRelay != co.DbRelay
                    || this.FanOperatingTime != co.FanOperatingTime
                    || this.IntegratedFanLife != co.IntegratedFanLife
                    || this.IntegratedCapacitorLife != co.IntegratedCapacitorLife)
                {
                    // One combined check covers the scalar and string members, and strings compare
                    // by value. The single log text does not say which member differed. IsExpanded
                    // and IsSelected are not part of it, so entries that differ only in expand or
                    // select state pass this check.
                    P7Log.Print(P7LogTypes.Normal, "プリミティブ型の不一致",  1);
                    return false;
                }

                //配列型の比較
                if (this.WarningFlg.Count() != co.WarningFlg.Count())
                {
                    // Arrays of different length, e.g. 4 entries against 3, fail here before any
                    // element is read. Neither array is null-checked, so both must be set; the
                    // property starts as four zero entries.
                    P7Log.Print(P7LogTypes.Normal, "WarningFlg.Count",  1);
                    return false;
                }
                else
                {
                    // Count() on an array gives its length through LINQ. The loop stops at the
                    // first differing int, e.g. 0x00 against 0x04 at index 2.
                    for (var i = 0; i < this.WarningFlg.Count(); ++i)
                    {
                        if (!this.WarningFlg[i].Equals(co.WarningFlg[i]))
                        {
                            P7Log.Print(P7LogTypes.Normal, string.Format("WarningFlg[{0}]", i),  1);
                            return false;
                        }
                    }
                }

                //DeviceInformation.ParameterSetting
                if (this.Parameters != null && co.Parameters != null)
                {
                    // This block runs only when both Parameters lists exist. If either is null it
                    // is skipped and the lists count as matching, so null against a list of five
                    // entries does not make Equals false. The same rule holds for both alarm
                    // lists, the wave graph parameter and the version info below.
                    if (this.Parameters.Count != co.Parameters.Count)
                    {
                        P7Log.Print(P7LogTypes.Normal, "Parameters.Count",  1);
                        return false;
                    }
                    else
                    {
                        for (var i = 0; i < this.Parameters.Count; ++i)
                        {
                            if (!this.Parameters[i].Equals(co.Parameters[i]))
                            {
                                // Unlike the other lists, this log line gives the Id and Value of
                                // both elements at the mismatching index instead of only the
                                // index.
                                P7Log.Print(P7LogTypes.Normal, $"{this.Parameters[i].Id} {this.Parameters[i].Value} {co.Parameters[i].Id} {co.Parameters[i].Value}", 1);
                                return false;
                            }
                        }
                    }
                }

                //Alarm.AlarmAndWarningsInfo.AlarmInfo
                if (this.AlarmAndWarnings != null && co.AlarmAndWarnings != null)
                {
                    if (this.AlarmAndWarnings.Count != co.AlarmAndWarnings.Count)
                    {
                        P7Log.Print(P7LogTypes.Normal, "AlarmAndWarnings.Count",  1);
                        return false;
                    }
                    else
                    {
                        for (var i = 0; i < this.AlarmAndWarnings.Count; ++i)
                        {
                            // Alarm entries compare by position through AlarmInfo.Equals, so a
                            // reordered alarm list counts as different.
                            if (!this.AlarmAndWarnings[i].Equals(co.AlarmAndWarnings[i]))
                            {
                                P7Log.Print(P7LogTypes.Normal, string.Format("AlarmAndWarnings[{0}]", i),  1);
                                return false;
                            }
                        }
                    }
                }

                //Alarm.AlarmAndWarningsInfo.SimultaneousAlarmInfo
                if (this.SimultaneousAlarms != null && co.SimultaneousAlarms != null)
                {
                    if (this.SimultaneousAlarms.Count != co.SimultaneousAlarms.Count)
                    {
                        P7Log.Print(P7LogTypes.Normal, "SimultaneousAlarms.Count",  1);
                        return false;
                    }
                    else
                    {
                        for (var i = 0; i < this.SimultaneousAlarms.Count; ++i)
                        {
                            // Simultaneous alarms use the same pattern: count first, then pairwise
                            // by index.
                            if (!this.SimultaneousAlarms[i].Equals(co.SimultaneousAlarms[i]))
                            {
                                P7Log.Print(P7LogTypes.Normal, string.Format("SimultaneousAlarms[{0}]", i),  1);
                                return false;
                            }
                        }
                    }
                }

                //WaveGraphic.WaveGraphicParameter
                if (this.WaveGraphicParameter != null && co.WaveGraphicParameter != null)
                {
                    // Compared as one object through its own Equals rather than element by
                    // element.
                    if (!this.WaveGraphicParameter.Equals(co.WaveGraphicParameter))
                    {
                        P7Log.Print(P7LogTypes.Normal, "WaveGraphicParameter", 1);
                        return false;
                    }
                }

                if (this.AmpVersionInfo != null && co.AmpVersionInfo != null)
                {
                    // ServoAmpVersionInfo.Equals decides here. With a null on either side, version
                    // info takes no part in the result.
                    if (!this.AmpVersionInfo.Equals(co.AmpVersionInfo))
                    {
                        P7Log.Print(P7LogTypes.Normal, "AmpVersionInfo", 1);
                        return false;
                    }
                }

                //List<ProjectFileDeviceInfo>
                if (this.Children != null && co.Children != null && this.Children.Count > 0 && this.Children.Count == co.Children.Count)
                {
                    // Children are visited only when both lists exist, this one has entries and
                    // both counts match. Each child's Equals runs this same method, so the walk
                    // goes down the whole tree. The deepest mismatch logs its own label before
                    // this level adds Children[i].
                    for (var i = 0; i < this.Children.Count; ++i)
                    {
                        if (!this.Children[i].Equals(co.Children[i]))
                        {
                            P7Log.Print(P7LogTypes.Normal, string.Format("Children[{0}]", i), 1);
                            return false;
                        }
                    }
                }

                // Reached once every check that ran found no difference.
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Returns the inherited object hash, which is based on the instance rather than on the
        /// members Equals compares.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
