/*
 * Holds the logging configuration as one instance shared by the whole process. It keeps an overall
 * level, a level for each log type, the parameter IDs whose changes are logged and the log type
 * those entries use. It also keeps the command codes the communication log keeps.
 * CheckLogTargetCommand filters a send or receive frame by its byte at index 2.
 */
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.Logs
{
    /// <summary>
    /// ログ出力の設定（出力レベル、種類ごとのレベル、パラメータ変更ログの対象、通信ログの対象コマンド）
    /// </summary>
    public class P7LogSettings
    {
        /// <summary>
        /// The instance is built in the static initializer. Every caller of Instance therefore
        /// shares the same list and dictionary objects, which stay changeable even though their
        /// properties have no setters.
        /// </summary>
        private static readonly P7LogSettings instance = new P7LogSettings();

        private P7LogSettings()
        {
        }

        public static P7LogSettings Instance => instance;

        /// <summary>出力レベル</summary>
        public P7LogLevels LogLevel { get; set; } = P7LogLevels.Error;

        /// <summary>種類ごとの出力レベル</summary>
        public Dictionary<P7LogTypes, P7LogLevels> LogTypeSettings { get; } = new Dictionary<P7LogTypes, P7LogLevels>
        {
            { P7LogTypes.Exception, P7LogLevels.Critical },
            { P7LogTypes.Abnormal, P7LogLevels.Error },
            { P7LogTypes.Compulsion, P7LogLevels.Critical },
            { P7LogTypes.Communication, P7LogLevels.Trace },
            { P7LogTypes.Normal, P7LogLevels.Information },
            { P7LogTypes.Other, P7LogLevels.Developer },
            { P7LogTypes.Debug, P7LogLevels.Trace },
        };

        /// <summary>パラメータ変更ログの種類</summary>
        public P7LogTypes ParamChangeLogType { get; set; } = P7LogTypes.Normal;

        /// <summary>変更をログに残すパラメータのID</summary>
        public List<int> ParamChangeLogParameterIds { get; } = new List<int>();

        /// <summary>通信ログに残すコマンドのコード（空なら全て）</summary>
        public List<byte> LogTargetCommandCodes { get; } = new List<byte>();

        /// <summary>送受信データ（3バイト目がコマンドコード）が通信ログの対象か</summary>
        public bool CheckLogTargetCommand(byte[] datas)
        {
            // An empty code list means no filter, so every frame passes, including a null array.
            if (this.LogTargetCommandCodes.Count == 0)
            {
                return true;
            }

            // With codes present, a frame needs at least three bytes and a listed code at index 2.
            // For example, with codes {5}, the frame {1, 2, 5} passes, {1, 2, 6} fails and {1, 5}
            // fails.
            return datas != null && datas.Length >= 3 && this.LogTargetCommandCodes.Contains(datas[2]);
        }
    }
}
