namespace SampleProject.Model.TrialRun
{
    /// <summary>ステップ動作状態</summary>
    public enum STEPStatus
    {
        /// <summary>移動準備状態</summary>
        Prepare,
        /// <summary>移動中状態</summary>
        Moving,
        /// <summary>待機中状態</summary>
        Waiting,
        /// <summary>実行中断中状態</summary>
        ExecPause,
        /// <summary>一時停止状態</summary>
        Pause,
        /// <summary>再開処理中状態</summary>
        Resuming,
        /// <summary>一時停止処理中状態</summary>
        Pausing,
        /// <summary>実行停止中状態</summary>
        ExecStop,
        /// <summary>停止処理中状態</summary>
        Stopping,
        /// <summary>オーダを受けてから実行完了までの状態</summary>
        Order,
    }
}
