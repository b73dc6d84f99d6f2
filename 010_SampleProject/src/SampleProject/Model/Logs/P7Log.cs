/*
 * Writes tab-separated log lines to rotating UTF-8 text files through one lazily created instance,
 * guarded by one static lock. StartLog fixes the overall level, the per-type levels and the
 * directory, and creates the first file. Each public Print overload captures the caller's file,
 * method and line from the stack and passes them to the private Print. That method filters by
 * level, appends the line and moves to a new file after a fixed line count. Nothing is written
 * unless the manager's log-output flag is on and StartLog has set a file name. The debug stopwatch
 * counters and the reflection dump of a type's members also write through Print.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Diagnostics;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Managers;

namespace SampleProject.Model.Logs
{
    /// <summary>
    /// P7 本体用の独自ログクラスです。
    /// Exe起動中に一度だけ呼び出し、Exe終了まで利用できるように Singleton で提供しております。
    /// </summary>
    public class P7Log
    {
        /// <summary> ログファイルの行数 </summary>
        private const int LogRotateCount = 5000;     //ローテート数
        /// <summary> ログファイルの世代数 </summary>
        private const int LogFileRotateCount = 10;     //ファイル世代数

        /// <summary> ログ排他オブジェクト </summary>
        private static readonly object LockObj = new object();
        /// <summary> 計測用ストップウォッチ </summary>
        private static Dictionary<String, Stopwatch> counterDic = new Dictionary<string, Stopwatch>();

        /// <summary> ログディレクトリパス </summary>
        private String logDirPath;
        /// <summary> ログファイルのパス </summary>
        private String logfileName;
        /// <summary> ログファイル名のベース </summary>
        private String logfileNameBase;
        /// <summary> ログファイルの行数 </summary>
        private int logCount;     //ファイル行数
        /// <summary> ログファイルの世代数 </summary>
        private int logFileCount;//ファイル世代数
        /// <summary> ログ出力レベル </summary>
        private P7LogLevels logLevel = P7LogLevels.Error;//ログ出力レベル
        /// <summary> ログ出力タイプ </summary>
        private Dictionary<P7LogTypes, P7LogLevels> logTypeSettings;//ログ出力タイプ

        /// <summary>
        /// Shared by all static methods, and several of them create it on demand. Only StartLog
        /// fills in the file name, so an instance created elsewhere writes nothing.
        /// </summary>
        private static P7Log instance = null;

        /// <summary>
        /// Constructor
        /// </summary>
        private P7Log()
        {
        }

        /// <summary>
        /// ログを開始します。
        /// </summary>
        /// <param name="level">ログ出力レベル</param>
        /// <param name="typeSettings">ログ出力タイプ設定</param>
        /// <param name="dirPath">ログディレクトリパス</param>
        /// <returns>true:開始成功 false:開始失敗</returns>
        public static bool StartLog(P7LogLevels level, Dictionary<P7LogTypes, P7LogLevels> typeSettings, string dirPath)
        {
            // With log output off, no instance or file is set up, and every later Print returns
            // early for the same reason.
            if (!PanatermManager.Instance.IsLogOutput)
            {
                return false;
            }

            // 起動時一度だけ呼び出される。
            if (instance == null)
            {
                instance = new P7Log();
            }
            // Calling StartLog again reuses the instance but resets both counters and starts a
            // fresh set of files under a new base name.
            instance.logLevel = level;
            instance.logTypeSettings = typeSettings;
            instance.logDirPath = dirPath;
            instance.logCount = 0;
            instance.logFileCount = 0;
            // The base name is a timestamp down to milliseconds, and the first file is base-0.log
            // in the given directory.
            instance.logfileNameBase = DateTime.Now.ToString("yyyyMMddHHmmssfff");
            var logfileName = instance.logfileNameBase + "-" + instance.logFileCount.ToString() + ".log";
            instance.logfileName = Path.Combine(instance.logDirPath, logfileName);

            bool isSuccess = true;

            FileStream fs = null;
            try
            {

                // ファイルを作成する
                if (!File.Exists(instance.logfileName))
                {
                    // Creating the directory first lets File.Create succeed on a fresh path.
                    Directory.CreateDirectory(Path.GetDirectoryName(instance.logfileName));
                }
                // File.Create empties any existing file of that name. The stream is closed at once
                // because each later write reopens the file by path.
                fs = File.Create(instance.logfileName);
                fs.Close();
                fs = null;
            }
            catch (Exception)
            {
                if (fs != null)
                {
                    fs.Close();
                }
                // Any failure creating the directory or the file makes StartLog return false, and
                // no start lines are written.
                isSuccess = false;
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }
            // The start lines use the Compulsion type, which the private Print writes whatever
            // levels are configured.
            if (isSuccess)
            {
                // ログ開始とともに設定情報をExeアセンブリを出力する。
                Print(P7LogTypes.Compulsion, "StartLog level:" + level.ToString() + " path:" + instance.logfileName);
                // Lists each type:level pair separated by single spaces, with no space after the
                // last pair.
                var logTypeSettingsLog = new StringBuilder();
                logTypeSettingsLog.Append("StartLog logTypeSettings ");
                int i = 0;
                foreach (KeyValuePair<P7LogTypes, P7LogLevels> pair in typeSettings)
                {
                    logTypeSettingsLog.Append(pair.Key.ToString());
                    logTypeSettingsLog.Append(":");
                    logTypeSettingsLog.Append(pair.Value.ToString());
                    if (i < typeSettings.Count - 1)
                    {
                        logTypeSettingsLog.Append(" ");
                    }
                    i++;
                }
                Print(P7LogTypes.Compulsion, logTypeSettingsLog.ToString());

                // Reads the informational version attribute of the executing assembly and writes
                // it as the third start line.
                Print(P7LogTypes.Compulsion, "StartLog ver:" + System.Reflection.Assembly.GetExecutingAssembly().GetCustomAttribute<System.Reflection.AssemblyInformationalVersionAttribute>().InformationalVersion);
            }
            return isSuccess;
        }

        /// <summary>
        /// ログを終了します。
        /// </summary>
        /// <returns>true:終了成功 false:終了失敗</returns>
        public static bool EndLog()
        {
            // Only reports whether log output is enabled. No file or instance state changes here.
            if (!PanatermManager.Instance.IsLogOutput)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// ログ出力を行います。
        /// </summary>
        /// <param name="type">ログの型</param>
        /// <param name="msg">メッセージ</param>
        public static void Print(P7LogTypes type, object msg, int stackLevel = 1)
        {
            // With stackLevel 1, frame 1 is the direct caller of this overload. The lock is
            // reentrant, so the nested private Print taking it again does not block.
            lock (LockObj)
            {
                //オブジェクト型でない可能性があるので、Messageは文字列型へ変換したDictionary型に格納する。
                var file = new StackFrame(stackLevel, true).GetFileName() ?? "null";
                var method = new StackFrame(stackLevel, true).GetMethod().Name;
                var lineNumber = new StackFrame(stackLevel, true).GetFileLineNumber();

                //メッセージ変換
                var message = msg == null ? "null" : msg.ToString();

                // A plain message is wrapped under the single key msg, so both overloads share the
                // key:value formatting.
                var msgs = new Dictionary<string, string>()
                {
                    {"msg", message },
                };

                //出力する。

                Print(type, file, method, lineNumber, msgs);
            }
        }
        /// <summary>
        /// ログ出力を行います。
        /// </summary>
        /// <param name="type">ログの型</param>
        /// <param name="msg">メッセージ</param>
        public static void Print(P7LogTypes type, Dictionary<string, string> msg, int stackLevel = 1)
        {
            lock (LockObj)
            {
                var file = new StackFrame(stackLevel, true).GetFileName() ?? "null";
                var method = new StackFrame(stackLevel, true).GetMethod().Name;
                var lineNumber = new StackFrame(stackLevel, true).GetFileLineNumber();

                Print(type, file, method, lineNumber, msg);
            }
        }

        /// <summary>
        /// パラメータ変更のログを記録
        /// </summary>
        /// <param name="parameter"></param>
        /// <param name="changeValue"></param>
        public static void ParamChangeWriteLog(Parameter parameter, long changeValue)
        {
            // Only parameter ids listed in the log settings are recorded. Any other id returns
            // without writing.
            if (!P7LogSettings.Instance.ParamChangeLogParameterIds.Contains(parameter.Id))
            {
                return;
            }

            // Print is called with its default stack level, so the recorded file and method are
            // this method's own, not its caller's.
            var msgs = new Dictionary<string, string>();
            msgs.Add("ParameterChange", "Write");
            msgs.Add("ParamID", parameter.Id.ToString());
            // After holds the parameter's current Value and Value holds changeValue, so one line
            // records both numbers.
            msgs.Add("After", parameter.Value.ToString());
            msgs.Add("Value", changeValue.ToString());
            Print(P7LogSettings.Instance.ParamChangeLogType, msgs);
        }

        /// <summary>
        /// パラメータ変更のログを記録
        /// </summary>
        /// <param name="parameter"></param>
        public static void ParamChangeReadLog(Parameter parameter)
        {
            if (!P7LogSettings.Instance.ParamChangeLogParameterIds.Contains(parameter.Id))
            {
                return;
            }

            var msgs = new Dictionary<string, string>();
            msgs.Add("ParameterChange", "Read");
            msgs.Add("ParamID", parameter.Id.ToString());
            msgs.Add("Value", parameter.Value.ToString());
            Print(P7LogSettings.Instance.ParamChangeLogType, msgs);
        }

        /// <summary>
        /// 現在のログファイルを退避する
        ///
        /// 社内リリース -> お客様提供の流れで試してもらった際に、ログファイルは追い出さないとロックがかかっているとのことで
        /// こちらで手動対応するとのことだったので、追い出す処理を呼べるようにします。
        /// </summary>
        /// <returns>true:退避成功 false:退避失敗</returns>
        public static bool StashLog()
        {
            // Copies the current file instead of moving it, so logging keeps appending to the same
            // file while the copy gets its own name.
            lock (LockObj)
            {
                if (!PanatermManager.Instance.IsLogOutput)
                {
                    return false;
                }

                if (instance == null)
                {
                    instance = new P7Log();
                }

                bool isSuccess = true;
                try
                {
                    if (!File.Exists(instance.logfileName))
                    {
                        isSuccess = false;
                    }


                    // Without a directory from StartLog there is no target path, so this returns
                    // false directly.
                    if (string.IsNullOrWhiteSpace(instance.logDirPath))
                    {
                        return false;
                    }

                    var name = Path.GetFileNameWithoutExtension(instance.logfileName);
                    // For a current file base-2.log, the copy is base-2-stashed-<timestamp>.log in
                    // the log directory.
                    var stashedPath = Path.Combine(instance.logDirPath, name + "-stashed-" + DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".log");

                    File.Copy(instance.logfileName, stashedPath);
                }
                catch (Exception)
                {
                    // A copy failure, such as a missing source file, is caught here and reported
                    // as false.
                    isSuccess = false;
                }
                return isSuccess;
            }
        }

        /// <summary>
        /// 計測のスタンバイをします
        /// </summary>
        /// <param name="name">計測したい場所のラベル名</param>
        [Conditional("DEBUG")]
        public static void CounterStart(String name)
        {
            // Calls to the counter methods are compiled out unless DEBUG is defined.
            if (instance == null)
            {
                instance = new P7Log();
            }

            // A label can be running only once at a time. A second start for the same label is
            // logged as Abnormal, and the first stopwatch keeps running.
            if (!counterDic.ContainsKey(name))
            {
                counterDic.Add(name, Stopwatch.StartNew());
            }
            else
            {
                P7Log.Print(P7LogTypes.Abnormal, "同じラベルのカウンタが呼ばれました。");
            }
        }

        /// <summary>
        /// 計測を終了します。
        /// </summary>
        /// <param name="name">計測したい場所のラベル名</param>
        [Conditional("DEBUG")]
        public static void CounterStop(String name)
        {
            if (instance == null)
            {
                instance = new P7Log();
            }

            if (counterDic.ContainsKey(name))
            {
                // Reading Elapsed and then removing the entry lets the same label be started
                // again.
                var span = counterDic[name].Elapsed;
                counterDic.Remove(name);
                // Frame 1 is the caller of CounterStop, so the line reports where the measurement
                // ended. Path.GetFileName drops the directory part.
                var file = Path.GetFileName(new StackFrame(1, true).GetFileName());
                var lineNumber = new StackFrame(1, true).GetFileLineNumber();
                P7Log.Print(P7LogTypes.Normal, file + "(Line:" + lineNumber + " ,Name:" + name + "): " + span.ToString());
            }
            else
            {
                Print(P7LogTypes.Abnormal, "カウンタが開始されていません。");
            }
        }

        /// <summary>
        /// 計測の終了しているタイマーを一括削除
        /// <para>※CounterStopを回避して処理したい場合はClearのみ実行にすると、</para>
        /// <para>Listに登録したまま削除されないので毎回実行するように。</para>
        /// </summary>
        [Conditional("DEBUG")]
        public static void CounterClear()
        {
            if (instance == null)
            {
                instance = new P7Log();
            }

            // Logs the number of labels currently held and their names, each followed by a comma
            // and a space.
            var deleteCountername = string.Empty;
            foreach (var counterName in counterDic.Keys)
            {
                deleteCountername += counterName + ", ";
            }
            var message = counterDic.Count.ToString() + " counters are cleared ->" + deleteCountername;
            P7Log.Print(P7LogTypes.Normal, message);
        }

        /// <summary>
        /// 指定した型に含まれるパブリックフィールド、プロパティ、メソッドをログに出力します。
        /// </summary>
        /// <param name="classType">指定する型</param>
        public static void ClassElementPrint(Type classType)
        {

            // Public and NonPublic combined with Instance covers every instance field but no
            // static ones.
            FieldInfo[] fields = classType.GetFields(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);

            foreach (FieldInfo field in fields)
            {
                //バッキングフィールドは表示しないように
                if (field.Name.StartsWith("<"))
                {
                    continue;
                }
                var msgs = new Dictionary<string, string>();
                msgs.Add("class", classType.Name);
                msgs.Add("kind", "field");
                msgs.Add("attributes", field.Attributes.ToString());
                msgs.Add("type", field.FieldType.ToString());
                msgs.Add("name", field.Name);
                // Each member goes out as its own Debug line, so the output obeys the level
                // configured for the Debug type.
                P7Log.Print(P7LogTypes.Debug, msgs);
            }

            PropertyInfo[] properties = classType.GetProperties(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);

            foreach (PropertyInfo property in properties)
            {
                var msgs = new Dictionary<string, string>();
                msgs.Add("class", classType.Name);
                msgs.Add("kind", "property");
                msgs.Add("attributes", property.GetMethod.Attributes.ToString());
                msgs.Add("type", property.PropertyType.ToString());
                msgs.Add("name", property.Name);
                P7Log.Print(P7LogTypes.Debug, msgs);
            }

            MethodInfo[] methods = classType.GetMethods(BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Public);

            foreach (MethodInfo method in methods)
            {
                //プロパティのアクセサメソッドは表示しない
                if (method.Name.StartsWith("get_") || method.Name.StartsWith("set_"))
                {
                    continue;
                }

                var msgs = new Dictionary<string, string>();
                msgs.Add("class", classType.Name);
                msgs.Add("kind", "method");
                msgs.Add("attributes", method.Attributes.ToString());
                msgs.Add("type", method.ReturnType.ToString());
                msgs.Add("name", method.Name);
                P7Log.Print(P7LogTypes.Debug, msgs);
            }

        }


        /// <summary>
        /// ログを出力します。
        /// </summary>
        /// <param name="type">ログの型</param>
        /// <param name="file">ファイル名</param>
        /// <param name="method">メソッド名</param>
        /// <param name="line">行数</param>
        /// <param name="msg">メッセージ</param>
        private static void Print(P7LogTypes type, string file, string method, int line, Dictionary<string, string> msg)
        {
            lock (LockObj)
            {
                // Checked again here because every public path ends in this method.
                if (!PanatermManager.Instance.IsLogOutput)
                {
                    return;
                }
                if (instance == null)
                {
                    instance = new P7Log();
                }

                // An instance created outside StartLog has no file name, so anything logged before
                // StartLog is dropped silently.
                if (string.IsNullOrWhiteSpace(instance.logfileName))
                {
                    return;
                }

                StringBuilder msgString = new StringBuilder();
                if (msg != null)
                {
                    // Joins the pairs as key:value with a tab between pairs and none after the
                    // last. For example, {a:1, b:2} becomes a:1, a tab, then b:2.
                    int msgCount = msg.Count;
                    int msgIndex = 0;
                    foreach (KeyValuePair<string, string> m in msg)
                    {
                        msgString.Append(m.Key + ":" + m.Value);
                        // 最終行にはタブコードを入れないように
                        msgIndex++;
                        if (msgCount != msgIndex)
                        {
                            msgString.Append("\t");
                        }
                    }
                }

                // ログ出力タイプ設定の取得
                P7LogLevels level = instance.logTypeSettings.ContainsKey(type) ? instance.logTypeSettings[type] : P7LogLevels.Error;

                // The timestamp goes to milliseconds, with a colon before the fraction.
                var nowDateTimeStr = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss:fff");

                // ファイル名に絶対Pathが記されていたら -> PANATERMから始めるように
                // 絶対Pathでなければファイル名だけを返すように
                var ind = file.LastIndexOf("PANATERM");
                // Keeps the path from the last occurrence of the marker onward, or otherwise just
                // the file name. A missing file name, passed in as "null", stays "null".
                file = ind != -1 ? file.Substring(ind) : Path.GetFileName(file);

                // A type missing from the settings gets Error. A type set to Trace is never
                // written unless it is Compulsion.
                if (level == P7LogLevels.Trace && type != P7LogTypes.Compulsion)
                {
                    return; // Traceレベルは強制出力以外は出力しない。
                }

                // The line is written when the type's level does not compare above the configured
                // level. Compulsion skips both checks.
                if (instance.logLevel < level && type != P7LogTypes.Compulsion)
                {
                    return; // ログ出力レベル外
                }

                StringBuilder logfileString = new StringBuilder();
                logfileString.Append("time:" + nowDateTimeStr + "\t");
                logfileString.Append($"type:{type}\t");
                logfileString.Append($"level:{level}\t");
                logfileString.Append($"file:{file}({line})\t");
                logfileString.Append("method:" + method + "\t");
                logfileString.Append(msgString.ToString());
                // Recreates the directory in case it was removed after StartLog.
                if (!File.Exists(instance.logfileName))
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(instance.logfileName));
                }
                // Each line opens, appends to and closes the file, so no handle stays open between
                // writes.
                File.AppendAllLines(instance.logfileName, new List<string>() { logfileString.ToString() }, Encoding.UTF8);

                instance.logCount++;
                // After 5000 written lines the next file is started. Calls that were filtered out
                // do not count.
                if (P7Log.LogRotateCount <= instance.logCount)
                {
                    instance.logCount = 0;
                    CreateNewLogFile();
                }
            }
        }

        /// <summary>
        /// 新しいログファイルを生成します。
        /// ファイルを分割して閲覧しやすくするために行います。
        /// </summary>
        /// <returns>true:作成成功/false:作成失敗</returns>
        private static bool CreateNewLogFile()
        {
            // Also reset here, so the line count is zero however this method is reached.
            instance.logCount = 0;
            instance.logFileCount++;
            // The index runs 0 to 9. After base-9.log comes base-0.log again, and File.Create
            // below empties it, so each base name has at most ten files.
            if (P7Log.LogFileRotateCount <= instance.logFileCount)
            {
                instance.logFileCount = 0;
            }

            var logfileName = instance.logfileNameBase + "-" + instance.logFileCount.ToString() + ".log";
            instance.logfileName = Path.Combine(instance.logDirPath, logfileName);

            bool isSuccess = true;

            FileStream fs = null;
            try
            {

                // ファイルを作成する
                if (!File.Exists(instance.logfileName))
                {
                    Directory.CreateDirectory(Path.GetDirectoryName(instance.logfileName));
                }
                fs = File.Create(instance.logfileName);
                fs.Close();
                fs = null;
            }
            catch (Exception)
            {
                if (fs != null)
                {
                    fs.Close();
                }
                isSuccess = false;
            }
            finally
            {
                if (fs != null)
                {
                    fs.Close();
                }
            }

            // Print ignores this result. On failure, logfileName still holds the new name, and the
            // next append creates the file there.
            return isSuccess;
        }
    }
}
