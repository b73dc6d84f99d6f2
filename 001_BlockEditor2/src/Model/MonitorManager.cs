/*
 * Polls monitor data about every 10 ms on a pool thread and raises Update on the thread that
 * called Start. Start records that thread's dispatcher and launches Execute. Stop clears the flag,
 * after which Execute makes one last poll, sets BlockNumber to -1 and exits.
 */
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace BlockEditor2.Model
{
    /// <summary>モニタにピン状態，位置プロファイルポインタを表示する</summary>
    class MonitorManager
    {
        static public MonitorManager Instance { get; set; } = new MonitorManager();

        /// <summary>モニターデータ更新イベント</summary>
        public event EventHandler<MonitorData>? Update;

        /// <summary>モニタリングするかどうか</summary>
        /// <remarks>true: モニタリングする</remarks>
        bool monitoring = false;

        MonitorData monitorData = new MonitorData();
        /// <summary>
        /// The dispatcher of the thread that calls Start, the UI thread. Execute runs on a pool
        /// thread, so Invoke marshals the Update handlers onto the UI thread.
        /// </summary>
        private static Dispatcher Dispatcher;

        private MonitorManager()
        {
        }

        /// <summary>モニタリングを開始する</summary>
        public void Start()
        {
            monitoring = true;
            // Captured before Task.Run, so Execute has a dispatcher to marshal to.
            Dispatcher = Dispatcher.CurrentDispatcher;

            Task.Run(Execute);
        }
        /// <summary>モニタリングを終了する</summary>
        public void Stop()
        {
            monitoring = false;
        }
        /// <summary>モニタリング動作</summary>
        /// <remarks>10msごと</remarks>
        void Execute()
        {
            monitoring = true;
            // Shares the manager's list rather than a copy, so GetPinState uses the current pin
            // configuration.
            monitorData.PinsConfigs = BlockEditorManager.Instance.PinsConfigs;
            while (true)
            {
                Thread.Sleep(10);
                if (monitoring)
                {
                    BlockEditorManager.Instance.UpdateMonitor(monitorData);
                    // Invoke waits until the handlers finish. Handlers receive the same
                    // monitorData object every tick, and the next poll overwrites it.
                    Dispatcher.Invoke(() =>
                    {
                        Update?.Invoke(this, monitorData);
                    });
                }
                else
                {
                    BlockEditorManager.Instance.UpdateMonitor(monitorData);
                    // Set after the final poll, so the last event reports that no block is
                    // running.
                    monitorData.BlockNumber = -1;
                    Dispatcher.Invoke(() =>
                    {
                        Update?.Invoke(this, monitorData);
                    });
                    break;
                }
            }
        }
    }
}
