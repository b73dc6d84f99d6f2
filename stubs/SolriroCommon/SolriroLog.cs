// Stand-in for SolriroCommon.Logs (the maker's logging library, not available here): the members
// that SolveRex and Gantry call. Each entry goes to System.Diagnostics.Trace, so any trace listener
// the host configures receives it.
using System;
using System.Diagnostics;

namespace SolriroCommon.Logs
{
    /// <summary>
    /// Levels the callers log with.
    /// </summary>
    public enum LogLevels
    {
        VERBOSE,
        Warn,
        CAUTION,
        Error,
        ERROR,
    }

    /// <summary>
    /// Categories the callers log under.
    /// </summary>
    public enum LogTypes
    {
        All,
        GENERAL,
        SYSTEM,
        ERROR,
        Exception,
    }

    public static class SolriroLog
    {
        /// <summary>
        /// Writes one entry: time, level, type and message.
        /// </summary>
        public static void Print(LogLevels level, LogTypes type, string message)
        {
            Trace.WriteLine(string.Format("{0:yyyy/MM/dd HH:mm:ss.fff}\t{1}\t{2}\t{3}", DateTime.Now, level, type, message));
        }

        /// <summary>
        /// Writes an exception with its stack trace.
        /// </summary>
        public static void Print(LogLevels level, LogTypes type, Exception ex)
        {
            Print(level, type, ex == null ? string.Empty : ex.ToString());
        }
    }
}
