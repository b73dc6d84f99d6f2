/*
 * Raises five periodic events from one 20 ms timer that runs on thread-pool threads. Each tick
 * increments a shared counter and raises the 20 ms event, plus each slower event whose period the
 * counter divides. A running flag skips a tick while the previous tick is still raising events, so
 * slow handlers drop ticks rather than overlap.
 */
using System;
using System.Threading;

namespace SampleProject.Model.Managers
{
    /// <summary>
    /// ポーリングイベントの引数
    /// </summary>
    public class PollingEventArgs : EventArgs
    {
        public PollingEventArgs(long tickCount)
        {
            this.TickCount = tickCount;
        }

        /// <summary>20ms周期の通し番号</summary>
        public long TickCount { get; }
    }

    /// <summary>
    /// 一定周期（20ms、100ms、200ms、500ms、1秒）でイベントを発生させるシングルトン
    /// </summary>
    public class PollingManager : IDisposable
    {
        private const int BaseIntervalMs = 20;
        private static readonly Lazy<PollingManager> instance = new Lazy<PollingManager>(() => new PollingManager());
        private readonly Timer timer;
        private long tickCount;
        private int running;

        private PollingManager()
        {
            // The first access to Instance builds the object, so the timer starts then, with its
            // first tick 20 ms later.
            this.timer = new Timer(this.OnTick, null, BaseIntervalMs, BaseIntervalMs);
        }

        public static PollingManager Instance => instance.Value;

        public event EventHandler<PollingEventArgs> Event_Every20ms;
        public event EventHandler<PollingEventArgs> Event_Every100ms;
        public event EventHandler<PollingEventArgs> Event_Every200ms;
        public event EventHandler<PollingEventArgs> Event_Every500ms;
        public event EventHandler<PollingEventArgs> Event_Every1sec;

        private void OnTick(object state)
        {
            // 前回の処理が終わっていなければ今回は飛ばす
            if (Interlocked.Exchange(ref this.running, 1) == 1)
            {
                return;
            }

            try
            {
                var tick = Interlocked.Increment(ref this.tickCount);
                var args = new PollingEventArgs(tick);
                this.Event_Every20ms?.Invoke(this, args);
                // Tick 25 raises the 20 ms, 100 ms and 500 ms events; tick 50 raises all five.
                if (tick % 5 == 0) this.Event_Every100ms?.Invoke(this, args);
                if (tick % 10 == 0) this.Event_Every200ms?.Invoke(this, args);
                if (tick % 25 == 0) this.Event_Every500ms?.Invoke(this, args);
                if (tick % 50 == 0) this.Event_Every1sec?.Invoke(this, args);
            }
            finally
            {
                // Clearing the flag in finally means a throwing handler does not block every later
                // tick.
                Interlocked.Exchange(ref this.running, 0);
            }
        }

        public void Dispose()
        {
            this.timer.Dispose();
        }
    }
}
