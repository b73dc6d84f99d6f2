/*
 * Holds the state written to and read back from a project file: version strings, the list of
 * device entries, wave graphic settings, favorite ID lists and several mode flags. Save hands the
 * whole object to FileHelper.Serialize together with a list of types. Load deserializes a separate
 * object with the same list and copies its members onto this instance, so callers keep their
 * existing reference. The DataContract sets IsReference, so an instance reached more than once in
 * the graph is written once and stays shared after reading. Equals walks the same data to check
 * that a save and load round trip kept it intact.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using ConetCommon.Utilities.Helpers;
using SampleProject.Model.Logs;

namespace SampleProject.Model.ProjectFile
{
    /// <summary>
    /// <para>プロジェクトファイルに保存するデータのクラス</para>
    /// </summary>
    [System.Serializable]
    [DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    public class ProjectFile
    {
        /// <summary>
        /// <para>ファイルバージョン（フォーマット変更のあったときはバージョンアップ）</para>
        /// </summary>
        [DataMember()]
        public string FileVersion { get; set; }

        /// <summary>
        /// <para>このプロジェクトファイルを作成したツール（P7-EASYHMIなど）のバージョン</para>
        /// </summary>
        [DataMember()]
        public string ToolVersion { get; set; }

        /// <summary>
        /// <para>アンプ情報（係列名、ニックネーム、シリアルNOなど）</para>
        /// <para>ワークスペース上に並んでいるアンプのリスト</para>
        /// </summary>
        [DataMember()]
        public List<ProjectFileDeviceInfo> DeviceData { get; set; }

        /// <summary>
        /// <para>波形グラフィック画面の各パラメータ値</para>
        /// </summary>
        [DataMember()]
        public List<WaveGraphic.WaveGraphicParameter> WaveGraphicParameters { get; set; }

        /// <summary>
        /// <para>開発管理者モードのフラグ</para>
        /// </summary>
        [DataMember()]
        public bool MakerMode { get; set; }

        /// <summary>
        /// <para>ユーザパラメータ ワークスペース</para>
        /// </summary>
        [DataMember()]
        public List<ParameterSettings.FavoriteInfo> FavoriteUserParameterIds { get; set; }

        /// <summary>
        /// <para>システムパラメータ ワークスペース</para>
        /// </summary>
        [DataMember()]
        public List<ParameterSettings.FavoriteInfo> FavoriteSystemParameterIds { get; set; }

        /// <summary>
        /// <para>オブジェクトのワークスペース（並びと選択状態）</para>
        /// </summary>
        [DataMember()]
        public List<ParameterSettings.FavoriteInfo> FavoriteObjectIds { get; set; }

        /// <summary>
        /// <para>ユーザパラメータ範囲外設定フラグ</para>
        /// </summary>
        [DataMember()]
        public bool UserParamEnableOutOfRange { get; set; }

        /// <summary>
        /// <para>システムパラメータ範囲外設定フラグ</para>
        /// </summary>
        [DataMember()]
        public bool SystemParamEnableOutOfRange { get; set; }

        /// <summary>
        /// <para>A6互換モードフラグ</para>
        /// </summary>
        [DataMember()]
        public bool IsA6CompatibleMode { get; set; }

        /// <summary>
        /// 保存
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns>true:成功 false:失敗</returns>
        public bool Save(string filePath)
        {
            // The type list names the classes that can appear in the saved object graph, including
            // the nested alarm, parameter and version types reached through ProjectFileDeviceInfo.
            // Load passes an identical list. A type added to the model here must also be added
            // there, so that a file written by Save can be read back. The bool from Serialize is
            // returned unchanged.
            return ConetCommon.Utilities.Helpers.FileHelper.Serialize<ProjectFile>(this, new List<System.Type>()
            {
                typeof(ProjectFile),
                typeof(ProjectFileDeviceInfo),
                typeof(WaveGraphic.WaveGraphicParameter),
                typeof(Alarm.AlarmAndWarningsInfo.AlarmInfo),
                typeof(Alarm.AlarmAndWarningsInfo.SimultaneousAlarmInfo),
                typeof(DeviceInformation.ParameterSetting),
                typeof(ServoAmpVersionInfo),
                typeof(Alarm.IncidentalItem)
            }, filePath);
        }

        /// <summary>
        /// 読み込み
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns>true:成功 false:失敗</returns>
        public bool Load(string filePath)
        {
            // Filled by Deserialize through ref. If it stays null, the cast below turns it into a
            // false result.
            object content = null;
            // Reads into a separate object rather than into this one, so a failed read leaves the
            // current members untouched.
            var errorCode = ConetCommon.Utilities.Helpers.FileHelper.Deserialize<ProjectFile>(filePath, ref content, new List<System.Type>()
            {
                typeof(ProjectFile),
                typeof(ProjectFileDeviceInfo),
                typeof(WaveGraphic.WaveGraphicParameter),
                typeof(Alarm.AlarmAndWarningsInfo.AlarmInfo),
                typeof(Alarm.AlarmAndWarningsInfo.SimultaneousAlarmInfo),
                typeof(DeviceInformation.ParameterSetting),
                typeof(ServoAmpVersionInfo),
                typeof(Alarm.IncidentalItem)
            });

            // Any code other than Successed ends the load here with the error logged, before any
            // member has been changed.
            if (errorCode != ConetCommon.Utilities.Helpers.FileHelper.DeserializeErrors.Successed)
            {
                P7Log.Print(P7LogTypes.Abnormal, string.Format("プロジェクトファイルのDeserializeに失敗 ErrorCode:{0}", errorCode), 1);
                return false;
            }

            // The 'as' cast yields null when the content is missing or of another type. A file
            // that deserializes to something else therefore also returns false without changing
            // this instance.
            var projectFile = content as ProjectFile;
            if (projectFile != null)
            {
                // Copies member by member onto this instance, and the lists are taken over by
                // reference from the temporary object. A new serialized member needs a line here
                // as well, or it is read from the file but never reaches this object.
                FileVersion = projectFile.FileVersion;
                ToolVersion = projectFile.ToolVersion;
                DeviceData = projectFile.DeviceData;
                WaveGraphicParameters = projectFile.WaveGraphicParameters;
                MakerMode = projectFile.MakerMode;
                FavoriteUserParameterIds = projectFile.FavoriteUserParameterIds;
                FavoriteSystemParameterIds = projectFile.FavoriteSystemParameterIds;
                FavoriteObjectIds = projectFile.FavoriteObjectIds;
                UserParamEnableOutOfRange = projectFile.UserParamEnableOutOfRange;
                SystemParamEnableOutOfRange = projectFile.SystemParamEnableOutOfRange;
                IsA6CompatibleMode = projectFile.IsA6CompatibleMode;
            }

            // True only when the cast succeeded and the members were copied.
            return projectFile != null;
        }

        /// <summary>
        /// =を意図してい使わない。ただし、プロジェクトファイルの保存と読み込みがちゃんと出来ているか確認する用途のみ
        /// </summary>
        /// <param name="obj"></param>
        /// <returns></returns>
        public override bool Equals(object obj)
        {
            // Anything that is not a ProjectFile, including null, falls to the false branch at the
            // end without a log line.
            var co = obj as ProjectFile;

            // The four lists compared below are read without null checks, so both objects must
            // have them set. A null list throws NullReferenceException.
            if (co != null)
            {
                //プリミティブ型の比較
                if (this.FileVersion != co.FileVersion
                    || this.ToolVersion != co.ToolVersion

                    || this.MakerMode != co.MakerMode
                    || this.UserParamEnableOutOfRange != co.UserParamEnableOutOfRange
                    || this.SystemParamEnableOutOfRange != co.SystemParamEnableOutOfRange)
                {
                    // Each check logs a label naming the first part that differs and returns at
                    // once, so one call logs at most one mismatch. Strings compare by value with
                    // !=, so two null versions count as equal.
                    P7Log.Print(P7LogTypes.Normal, "FileVersion ToolVersion MakerMode EnableOutOfRange",  1);
                    return false;
                }

                //ProjectFileDeviceInfo
                if (this.DeviceData.Count != co.DeviceData.Count)
                {
                    P7Log.Print(P7LogTypes.Normal, "DeviceData.Count",  1);
                    return false;
                }
                else
                {
                    // Elements are compared pairwise by index through their own Equals, so order
                    // matters: [A,B] against [B,A] fails at index 0.
                    for (var i = 0; i < this.DeviceData.Count; ++i)
                    {
                        if (!this.DeviceData[i].Equals(co.DeviceData[i]))
                        {
                            // ProjectFileDeviceInfo.Equals logs its own detail first, and this
                            // line then adds the index of the entry that differed.
                            P7Log.Print(P7LogTypes.Normal, string.Format("DeviceData[{0}]", i),  1);
                            return false;
                        }
                    }
                }

                //WaveGraphic.WaveGraphicParameter
                if (this.WaveGraphicParameters.Count != co.WaveGraphicParameters.Count)
                {
                    P7Log.Print(P7LogTypes.Normal, "WaveGraphicParameters.Count",  1);
                    return false;
                }
                else
                {
                    for (var i = 0; i < this.WaveGraphicParameters.Count; ++i)
                    {
                        if (!this.WaveGraphicParameters[i].Equals(co.WaveGraphicParameters[i]))
                        {
                            P7Log.Print(P7LogTypes.Normal, string.Format("WaveGraphicParameters[{0}]", i),  1);
                            return false;
                        }
                    }
                }

                //ParameterSettings.FavoriteInfo
                if (this.FavoriteUserParameterIds.Count != co.FavoriteUserParameterIds.Count)
                {
                    P7Log.Print(P7LogTypes.Normal, "FavoriteUserParameterIds.Count",  1);
                    return false;
                }
                else
                {
                    for (var i = 0; i < this.FavoriteUserParameterIds.Count; ++i)
                    {
                        // The user and system favorite lists follow the same count-then-index
                        // pattern, so a favorites list with one entry more, e.g. 5 against 4,
                        // fails on the count alone.
                        if (!this.FavoriteUserParameterIds[i].Equals(co.FavoriteUserParameterIds[i]))
                        {
                            P7Log.Print(P7LogTypes.Normal, string.Format("FavoriteUserParameterIds[{0}]", i),  1);
                            return false;
                        }
                    }
                }

                if (this.FavoriteSystemParameterIds.Count != co.FavoriteSystemParameterIds.Count)
                {
                    P7Log.Print(P7LogTypes.Normal, "FavoriteSystemParameterIds.Count",  1);
                    return false;
                }
                else
                {
                    for (var i = 0; i < this.FavoriteSystemParameterIds.Count; ++i)
                    {
                        if (!this.FavoriteSystemParameterIds[i].Equals(co.FavoriteSystemParameterIds[i]))
                        {
                            P7Log.Print(P7LogTypes.Normal, string.Format("FavoriteSystemParameterIds[{0}]", i),  1);
                            return false;
                        }
                    }
                }

                // Reached only after every compared member and list element matched.
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Overridden next to Equals, but the value comes from the inherited object hash. It
        /// depends on the instance, not on the members compared above.
        /// </summary>
        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
