/*
 * Maps an amp to its block-function version number, where 0 means not supported. It looks up the
 * amp's series name from its product number, then finds that series in a fixed table of minimum
 * CPU1 version and block version. It returns the table's version only when the amp's CPU1 version
 * is at least the minimum, or when no CPU1 version is known.
 */
using System.Collections.Generic;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;

namespace SampleProject.Model.BlockEditor
{
    /// <summary>
    /// ブロック機能バージョン番号アダプタ
    /// </summary>
    public class BlockVersionAdapter
    {
        /// <summary>
        /// ブロック機能バージョン情報テーブル
        /// </summary>
        private static readonly Dictionary<string, BlockVersionEntry> BlockVersions = new Dictionary<string, BlockVersionEntry>
        {
            // 機種情報名, {最小CPU1バージョン, ブロック機能バージョン}
            { "MINAS A6SE", new BlockVersionEntry("1.15", 2) },
            { "MINAS A6SF", new BlockVersionEntry("1.15", 2) },
            { "MINAS A6SG", new BlockVersionEntry("1.15", 2) },
            { "MINAS A6SL", new BlockVersionEntry("1.15", 2) },
            { "MINAS A6SM", new BlockVersionEntry("1.15", 2) },
            // 機種情報名 {最小CPU1バージョン, ブロック機能バージョン}
            { "MINAS A6ST", new BlockVersionEntry("3.06", 1) },
        };

        /// <summary>
        /// アンプに対応するブロック機能バージョン番号を返す
        /// </summary>
        /// <param name="targetAmp">サーボアンプ</param>
        /// <returns>
        /// ブロック機能バージョン番号
        /// 0 : 未対応
        /// </returns>
        public static int GetBlockVersion(ServoAmp targetAmp)
        {
            // A null amp is not supported.
            if (targetAmp == null)
            {
                return 0;
            }

            // シリーズ名を取得
            var seriesName = SeriesInfo.Instance.GetSeriesName(targetAmp.ProductNo);
            // A product number with no series name is not supported.
            if (seriesName == null)
            {
                // 未登録のため対象外
                return 0;
            }

            // シリーズ名をキーにブロック機能バージョン番号情報を検索
            if (!BlockVersions.TryGetValue(seriesName, out var entry))
            {
                // 未登録のため対象外
                return 0;
            }

            // 最低バージョンのソフトウェアが動作しているか
            var version = targetAmp.VersionInfo.CPU1Version;

            // With no CPU1 version available, the minimum check is skipped and the table value is
            // used as is. An A6SE with an empty version gets 2.
            if (string.IsNullOrEmpty(version))
            {
                // バージョンが取得できない場合は、ブロック機能バージョン番号をそのまま返す
                return entry.BlockVersion;
            }
            else if (!SeriesInfo.Instance.IsVersionGreaterThanOrEqual(version, entry.MinCpu1Version))
            {
                // 最低バージョンのソフトウェアが動作していない場合は、0を返す
                return 0;
            }

            // ブロック機能バージョン番号を返す
            return entry.BlockVersion;
        }

        /// <summary>
        /// バージョン情報クラス
        /// </summary>
        private class BlockVersionEntry
        {
            /// <summary>バージョン情報クラスの初期化</summary>
            /// <param name="minCpu1Version">最小CPU1バージョン番号</param>
            /// <param name="blockVersion">ブロック機能バージョン番号</param>
            public BlockVersionEntry(string minCpu1Version, int blockVersion)
            {
                // Both values are fixed at construction and are read-only afterwards.
                MinCpu1Version = minCpu1Version;
                BlockVersion = blockVersion;
            }

            /// <summary>最小CPU1バージョン番号</summary>
            public string MinCpu1Version { get; }

            /// <summary>ブロック機能バージョン番号</summary>
            public int BlockVersion { get; }
        }
    }
}
