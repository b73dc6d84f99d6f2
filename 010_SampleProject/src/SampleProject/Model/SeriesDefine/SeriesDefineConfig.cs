/*
 * Manages series definition database files kept in a ValidDB and an InvalidDB folder under the
 * application's DB root path. The constructor scans both folders into EnableSeriesList and
 * DisableSeriesList, keyed by file name without extension and holding full paths, and snapshots
 * those paths as the startup state. LoadUserSeries copies an outside file into one of the folders,
 * first calling CreateBackupDB so a file present at startup is saved once with the suffix bak
 * appended. RestoreStartingPoint uses those backups and the snapshot to roll both folders back,
 * while CleanBackupSeries deletes the backups instead.
 */
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SampleProject.Drivers;

namespace SampleProject.Model.SeriesDefine
{
    /// <summary>
    /// 機種定義変更機能の設定クラス
    /// </summary>
    public class SeriesDefineConfig
    {
        /// <summary>
        /// 読み込みエラー種別
        /// </summary>
        public enum LoadErrorDBStatus
        {
            /// <summary> 登録可能</summary>
            Valid = 0,
            /// <summary> DBファイルオープン失敗</summary>
            DBOpenError,
            /// <summary> シリーズ情報の取得失敗</summary>
            GetSeriesInfoError,
            /// <summary> シリーズ名の取得失敗</summary>
            GetSeriesNameError,
            /// <summary>モデル名の命名規則取得失敗</summary>
            GetRegexpError,
        }

        private readonly string validFolderName = "ValidDB";    // 有効な機種定義ファイルがおかれているフォルダ名
        private readonly string invalidFolderName = "InvalidDB";// 無効な機種定義ファイルがおかれているフォルダ名
        /// <summary>
        /// The suffix is appended to the whole file name, so A.db is backed up as A.dbbak. That
        /// name no longer has the .db extension, so InitSeriesList skips it.
        /// </summary>
        private readonly string backupSuffix = "bak";// バックアップファイルにつく接尾語

        /// <summary>
        /// 有効な機種定義ファイルパスリスト
        /// </summary>
        public Dictionary<string, string> EnableSeriesList { get; private set; } = new Dictionary<string, string>();

        /// <summary>
        /// 無効な機種定義ファイルパスリスト
        /// </summary>
        public Dictionary<string, string> DisableSeriesList { get; private set; } = new Dictionary<string, string>();

        /// <summary>
        /// 起動時の有効な機種定義
        /// </summary>
        private readonly List<string> startingEnableSeriesList = new List<string>();

        /// <summary>
        /// 起動時の無効な機種定義
        /// </summary>
        private readonly List<string> startingDisableSeriesList = new List<string>();

        /// <summary>
        /// 機種定義DBの設定
        /// </summary>
        public SeriesDefineConfig()
        {
            // Both folders must exist at this point, because Directory.GetFiles in InitSeriesList
            // throws if a folder is missing.
            string DBRootPath = AppPath.Instance.DBFilePath;

            ValidDBFolderPath = Path.Combine(DBRootPath, this.validFolderName);
            InvalidDBFolderPath = Path.Combine(DBRootPath, this.invalidFolderName);

            InitSeriesList(EnableSeriesList, ValidDBFolderPath);
            InitSeriesList(DisableSeriesList, InvalidDBFolderPath);

            // The snapshots hold full paths as Directory.GetFiles returns them. CreateBackupDB and
            // RestoreDirecory compare against them, so paths built elsewhere must match this form
            // to be found.
            this.startingEnableSeriesList = EnableSeriesList.Select(d => d.Value).ToList();
            this.startingDisableSeriesList = DisableSeriesList.Select(d => d.Value).ToList();
        }

        /// <summary>
        /// 有効な機種定義のDBフォルダのパス
        /// </summary>
        public string ValidDBFolderPath { get; set; }

        /// <summary>
        /// 無効な機種定義のDBフォルダのパス
        /// </summary>
        public string InvalidDBFolderPath { get; set; }

        /// <summary>
        /// ファイル操作
        /// 機種定義ファイルを有効から無効へ
        /// </summary>
        /// <param name="seriesName"></param>
        /// <returns></returns>
        public bool MoveDbFileEnableToDisenable(string seriesName)
        {
            string fromPath;
            // A name absent from EnableSeriesList returns false without touching the file system.
            if (EnableSeriesList.ContainsKey(seriesName))
            {
                fromPath = EnableSeriesList[seriesName];
            }
            else
            {
                return false;
            }

            // The file keeps its name and only changes folder. Only the file moves; neither
            // dictionary is updated here.
            string toPath = Path.Combine(InvalidDBFolderPath, Path.GetFileName(EnableSeriesList[seriesName]));
            try
            {
                File.Move(fromPath, toPath);
            }
            catch (IOException)
            {
                // File.Move throws IOException when the destination already exists, and that case
                // is reported as false. Other exceptions propagate to the caller.
                return false;
            }
            return true;
        }

        /// <summary>
        /// ファイル操作
        /// 機種定義ファイルを無効から有効へ
        /// </summary>
        /// <param name="seriesName"></param>
        /// <returns></returns>
        public bool MoveDbFileDisenableToEnable(string seriesName)
        {
            string fromPath;
            // This mirrors the move above, from InvalidDB to ValidDB. It gives the same false
            // results for an unknown name or an IOException, and it also leaves both dictionaries
            // as they are.
            if (DisableSeriesList.ContainsKey(seriesName))
            {
                fromPath = DisableSeriesList[seriesName];
            }
            else
            {
                return false;
            }

            string toPath = Path.Combine(ValidDBFolderPath, Path.GetFileName(DisableSeriesList[seriesName]));
            try
            {
                File.Move(fromPath, toPath);
            }
            catch (IOException)
            {
                return false;
            }
            return true;

        }

        /// <summary>
        /// 機種定義ファイルのテスト
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public LoadErrorDBStatus IsLoadErrorUserSeries(string path)
        {
            SQLiteWrapper SQLite = new SQLiteWrapper();
            var seriesInfoList = SQLite.GetSeriesInfo(path);
            // A null series list maps to GetSeriesInfoError, and an empty list maps to
            // DBOpenError.
            if (seriesInfoList == null)
            {
                return LoadErrorDBStatus.GetSeriesInfoError;
            }
            if (seriesInfoList.Count == 0)
            {
                return LoadErrorDBStatus.DBOpenError;
            }
            // Only the first series entry is validated. Both its name and its regexp must be
            // non-empty for the result to be Valid.
            var seriesInfo = seriesInfoList.First();
            if (string.IsNullOrEmpty(seriesInfo.SeriesName))
            {
                return LoadErrorDBStatus.GetSeriesNameError;
            }
            if (string.IsNullOrEmpty(seriesInfo.Regexp))
            {
                return LoadErrorDBStatus.GetRegexpError;
            }
            return LoadErrorDBStatus.Valid;
        }

        /// <summary>
        /// ファイル操作
        /// 指定した機種定義ファイルをユーザに読み込む
        /// </summary>
        /// <param name="path"></param>
        public void LoadUserSeries(string path)
        {
            // The series key is the file name without extension, so importing A.db from any folder
            // updates key A.
            string addfileName = Path.GetFileName(path);
            string seriesName = Path.GetFileNameWithoutExtension(path);
            string addPath = string.Empty;
            // InvalidDB is checked first, so a name already there stays disabled even if ValidDB
            // also holds it. A name in neither folder is added as enabled.
            if (IsExistDBInvalid(path))
            {
                addPath = Path.Combine(InvalidDBFolderPath, addfileName);
                // The dictionary entry is set before copying, so it already points at the
                // destination when the copy runs.
                DisableSeriesList[seriesName] = addPath;
            }
            else if (IsExistDBValid(path))
            {
                addPath = Path.Combine(ValidDBFolderPath, addfileName);
                EnableSeriesList[seriesName] = addPath;
            }
            // どちらのフォルダにも無い場合
            else
            {
                addPath = Path.Combine(ValidDBFolderPath, addfileName);
                EnableSeriesList[seriesName] = addPath;
            }

            // When the source already is the destination file, copying it onto itself is skipped
            // and only the dictionary update remains.
            if (Path.GetFullPath(path) == Path.GetFullPath(addPath))
            {
                return;
            }
            // The backup must come before the copy, because File.Copy with overwrite true replaces
            // the startup version that the backup preserves.
            CreateBackupDB(path);
            File.Copy(path, addPath, true);
        }

        /// <summary>
        /// 有効フォルダに機種定義が存在するか
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public bool IsExistDBValid(string path)
        {
            // Only the file name of path is used, so the check is whether a file of that name sits
            // in ValidDB, wherever path itself points.
            string validPath = Path.GetFileName(path);
            if (File.Exists(Path.Combine(ValidDBFolderPath, validPath)))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// 無効フォルダに機種定義が存在するか
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public bool IsExistDBInvalid(string path)
        {
            string invalidPath = Path.GetFileName(path);
            if (File.Exists(Path.Combine(InvalidDBFolderPath, invalidPath)))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// 変更を破棄して起動時のリストに戻す
        /// </summary>
        public void RestoreStartingPoint()
        {
            // Each folder is restored from its own backups and its own startup snapshot.
            RestoreDirecory(InvalidDBFolderPath, this.startingDisableSeriesList);
            RestoreDirecory(ValidDBFolderPath, this.startingEnableSeriesList);
        }

        /// <summary>
        /// フォルダのバックアップファイルを削除する
        /// </summary>
        public void CleanBackupSeries()
        {
            // Any file whose full path contains the suffix is deleted, in both folders.
            foreach (string path in Directory.GetFiles(InvalidDBFolderPath))
            {
                if (path.Contains(this.backupSuffix))
                {
                    File.Delete(path);
                }
            }

            foreach (string path in Directory.GetFiles(ValidDBFolderPath))
            {
                if (path.Contains(this.backupSuffix))
                {
                    File.Delete(path);
                }
            }
        }

        /// <summary>
        /// 編集中のデバイスの機種定義DBパスを返す
        /// </summary>
        /// <returns></returns>
        public List<string> GetDisableSeriesPath()
        {
            // Maps each device in EditDevices to a DB file path, going from product number to DB
            // name to path. The result has one entry per device, in device order.
            List<Device.ServoAmp> devices = Managers.PanatermManager.Instance.EditDevices;

            return devices.Select(s => Device.SeriesInfo.Instance.GetSeriesDBFilePath(Device.SeriesInfo.Instance.GetDBName(s.ProductNo))).ToList();
        }

        /// <summary>
        /// 機種定義IDリストを作る
        /// </summary>
        /// <param name="dbDic"></param>
        /// <param name="dbPath"></param>
        private void InitSeriesList(Dictionary<string, string> dbDic, string dbPath)
        {
            // Only top-level files whose extension is exactly .db are listed, and the first path
            // seen for a name is kept.
            dbDic.Clear();
            foreach (string path in Directory.GetFiles(dbPath))
            {
                if (Path.GetExtension(path) != ".db")
                {
                    continue;
                }
                string fileName = Path.GetFileNameWithoutExtension(path);
                if (!dbDic.ContainsKey(fileName))
                {
                    dbDic.Add(fileName, path);
                }
            }
        }

        /// <summary>
        ///  バックアップファイルを元に戻し、フォルダの中身を起動時のリストの通りにする。
        /// </summary>
        /// <param name="targetFolder"></param>
        /// <param name="startingSeriesList"></param>
        private void RestoreDirecory(string targetFolder, List<string> startingSeriesList)
        {
            // In the first pass each backup replaces its file. Removing the suffix from the backup
            // path gives the file's path, for example ValidDB/A.dbbak back to ValidDB/A.db.
            foreach (string path in Directory.GetFiles(targetFolder))
            {
                if (path.Contains(this.backupSuffix))
                {
                    string deletePath = path.Replace(this.backupSuffix, string.Empty);
                    // The current file is deleted first because File.Move does not overwrite an
                    // existing destination.
                    File.Delete(deletePath);
                    File.Move(path, deletePath);
                }
            }

            // In the second pass, run after the restore, the folder is listed again. Any file
            // whose full path is not in the snapshot is deleted, which removes files added since
            // startup.
            foreach (string path in Directory.GetFiles(targetFolder))
            {
                if (startingSeriesList.Contains(path) == false)
                {
                    File.Delete(path);
                }
            }
        }

        /// <summary>
        /// 機種定義DBをバックアップする
        /// </summary>
        /// <param name="addpath"></param>
        private void CreateBackupDB(string addpath)
        {
            // The backup name is the file name with bak appended, for example A.db becomes
            // A.dbbak.
            string addfileName = Path.GetFileName(addpath) ?? "";
            string addBackupfileName = Path.GetFileName(addpath) + this.backupSuffix;
            // 無効になっているファイルなら
            if (IsExistDBInvalid(addpath))
            {
                string originalInvalidPath = Path.Combine(InvalidDBFolderPath, addfileName);
                // 起動時から存在しているなら
                if (startingDisableSeriesList.Contains(originalInvalidPath))
                {
                    // The copy is made only when no backup exists yet. Repeated imports of the
                    // same name therefore keep the startup version, not an earlier import.
                    string backupFilePath = Path.Combine(InvalidDBFolderPath, addBackupfileName);
                    if (File.Exists(backupFilePath) == false)
                    {
                        File.Copy(originalInvalidPath, backupFilePath, true);
                    }
                }
            }
            // 有効であるパスが存在する
            if (IsExistDBValid(addpath))
            {
                // The same rule applies in ValidDB. The two folders are checked independently, so
                // a name present in both gets a backup in each.
                string originalValidPath = Path.Combine(ValidDBFolderPath, addfileName);
                // 起動時から存在しているなら
                if (startingEnableSeriesList.Contains(originalValidPath))
                {
                    string backupFilePath = Path.Combine(ValidDBFolderPath, addBackupfileName);
                    if (File.Exists(backupFilePath) == false)
                    {
                        File.Copy(originalValidPath, backupFilePath, true);
                    }
                }
            }
        }
    }
}
