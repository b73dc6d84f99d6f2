/*
 * Holds a smaller view of a project file: the version strings, the device list, the wave graphic
 * settings and the maker mode flag. Here the device list is typed as DeviceInformation.DeviceInfo
 * rather than ProjectFileDeviceInfo. Load deserializes into a separate object and copies those
 * five members onto this instance, the same way ProjectFile.Load does.
 */
using System.Collections.Generic;
using ConetCommon.Utilities.Helpers;
using SampleProject.Model.Logs;

namespace SampleProject.Model.ProjectFile
{
    /// <summary>
    /// <para>プロジェクトファイルに保存するデータのクラス</para>
    /// </summary>
    [System.Serializable]
    [System.Runtime.Serialization.DataContract(IsReference = true, Namespace = "http://schemas.datacontract.org/2004/07/SampleProject.Model")]
    public class ProjectInfo
    {
        /// <summary>
        /// <para>ファイルバージョン（フォーマット変更のあったときはバージョンアップ）</para>
        /// </summary>
        [System.Runtime.Serialization.DataMember()]
        public string FileVersion { get; set; }

        /// <summary>
        /// <para>このプロジェクトファイルを作成したツール（P7-EASYHMIなど）のバージョン</para>
        /// </summary>
        [System.Runtime.Serialization.DataMember()]
        public string ToolVersion { get; set; }

        /// <summary>
        /// <para>アンプ情報（係列名、ニックネーム、シリアルNOなど）</para>
        /// <para>ワークスペース上に並んでいるアンプのリスト</para>
        /// </summary>
        [System.Runtime.Serialization.DataMember()]
        public List<DeviceInformation.DeviceInfo> DeviceData { get; set; }

        /// <summary>
        /// <para>波形グラフィック画面の各パラメータ値</para>
        /// </summary>
        [System.Runtime.Serialization.DataMember()]
        public List<WaveGraphic.WaveGraphicParameter> WaveGraphicParameters { get; set; }

        /// <summary>
        /// <para>開発管理者モードのフラグ</para>
        /// </summary>
        [System.Runtime.Serialization.DataMember()]
        public bool MakerMode { get; set; }

        /// <summary>
        /// 読み込み
        /// </summary>
        /// <param name="filePath"></param>
        /// <returns>true:成功 false:失敗</returns>
        public bool Load(string filePath)
        {
            object content = null;
            // Only ProjectInfo is passed in the type list, unlike the eight types that
            // ProjectFile.Load passes.
            var errorCode = ConetCommon.Utilities.Helpers.FileHelper.Deserialize<ProjectInfo>(filePath, ref content, new List<System.Type>()
            {
                typeof(ProjectInfo)
            });

            // On any error code the failure is logged with the same message ProjectFile.Load uses,
            // and this instance keeps its members.
            if (errorCode != ConetCommon.Utilities.Helpers.FileHelper.DeserializeErrors.Successed)
            {
                P7Log.Print(P7LogTypes.Abnormal, string.Format("プロジェクトファイルのDeserializeに失敗 ErrorCode:{0}", errorCode), 1);
                return false;
            }

            // A null or differently typed result leaves the members as they were and makes Load
            // return false.
            var projectFile = content as ProjectInfo;
            if (projectFile != null)
            {
                FileVersion = projectFile.FileVersion;
                ToolVersion = projectFile.ToolVersion;
                DeviceData = projectFile.DeviceData;
                WaveGraphicParameters = projectFile.WaveGraphicParameters;
                MakerMode = projectFile.MakerMode;
            }

            return projectFile != null;
        }
    }
}
