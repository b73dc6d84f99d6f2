/*
 * Singleton that holds the amp chosen for AI tuning and builds a new AITuningPreference whenever
 * that target is assigned. It also looks up the text for an AI tuning error code in the common
 * database, falling back to the code itself.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Model.Device;
using SampleProject.Model.Entity;

namespace SampleProject.Model.AITuning
{
    /// <summary>
    /// AIチューニングの対象アンプと設定を保持し、AIチューニングのエラーの文言を引くシングルトン
    /// </summary>
    public class AICoreSentinel
    {
        /// <summary>
        /// Lazy creates the single instance on first access to Instance.
        /// </summary>
        private static readonly Lazy<AICoreSentinel> instance = new Lazy<AICoreSentinel>(() => new AICoreSentinel());

        private ServoAmp target;

        private AICoreSentinel()
        {
        }

        public static AICoreSentinel Instance => instance.Value;

        /// <summary>AIチューニングの対象のアンプ（設定すると、そのアンプの設定を作る）</summary>
        public ServoAmp Target
        {
            get
            {
                return this.target;
            }

            set
            {
                // Any assignment, even of the same amp, replaces Pref and discards its earlier
                // settings; null clears Pref.
                this.target = value;
                this.Pref = value == null ? null : new AITuningPreference(value);
            }
        }

        /// <summary>AIチューニングの設定</summary>
        public AITuningPreference Pref { get; private set; }

        /// <summary>エラーコードの文言（共通DBの AITuningErrorMsg、なければコード）</summary>
        public string GetErrorMessage(string code)
        {
            // When the database file is missing, no query runs.
            var path = AppPath.CommonDBFilePath;
            var messages = File.Exists(path) ? new SQLiteWrapper().Select<AITuningErrorMsgEntity>(path, "AITuningErrorMsg", "Code = @p0", code) : null;
            // A failed query or a missing row returns the code itself, so a null code gives null.
            return messages?.FirstOrDefault()?.Message ?? code;
        }
    }
}
