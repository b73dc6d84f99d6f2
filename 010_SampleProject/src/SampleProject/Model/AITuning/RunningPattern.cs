/*
 * Holds one row of an AI tuning run pattern: start and stop positions, the speed and ramp time for
 * the main move, a wait time, and the speed and ramp time for the move to the start. A row can be
 * built empty with the field defaults, copied from another row under a new number, or restored
 * from saved preference data. MoveAmount is signed; start 100 and stop 40 give -60, and it is
 * re-announced whenever either position changes.
 */
using SampleProject.ViewModel;

namespace SampleProject.Model.AITuning
{
    /// <summary>
    /// AIチューニング用のパターン情報(1行ごと分を持つ)
    /// </summary>
    public class RunningPattern : ViewModelBase
    {
        /// <summary>
        /// 初期化
        /// </summary>
        public RunningPattern()
        {
        }

        /// <summary>
        /// Copies every value from src but takes the row number from the caller. Fields are set
        /// directly, so no notifications are raised during construction.
        /// </summary>
        public RunningPattern(int no, RunningPattern src)
        {
            this.no = no;
            this.startPosition = src.StartPosition;
            this.stopPosition = src.StopPosition;
            this.targetSpeed = src.TargetSpeed;
            this.speedTime = src.SpeedTime;
            this.waitTime = src.WaitTime;
            this.preSpeed = src.PreSpeed;
            this.preSpeedTime = src.PreSpeedTime;
        }

        /// <summary>
        /// Restores a saved row field by field, its number included, again without notifications.
        /// </summary>
        public RunningPattern(AITuningPreferenceDatas.RunningPatternDatas src)
        {
            this.no = src.No;
            this.startPosition = src.StartPosition;
            this.stopPosition = src.StopPosition;
            this.targetSpeed = src.TargetSpeed;
            this.speedTime = src.SpeedTime;
            this.waitTime = src.WaitTime;
            this.preSpeed = src.PreSpeed;
            this.preSpeedTime = src.PreSpeedTime;
        }

        /// <summary>番号</summary>
        private int no; public int No { get { return this.no; } set { this.no = value; OnPropertyChanged(() => No); } }
        /// <summary>移動開始位置</summary>
        private int startPosition;  public int StartPosition { get { return this.startPosition; } set { this.startPosition = value; OnPropertyChanged(() => StartPosition); OnPropertyChanged(() => MoveAmount); } }
        /// <summary>移動停止位置</summary>
        private int stopPosition;  public int StopPosition { get { return this.stopPosition; } set { this.stopPosition = value; OnPropertyChanged(() => StopPosition); OnPropertyChanged(() => MoveAmount); } }
        /// <summary>移動量</summary>
        public int MoveAmount { get { return StopPosition - StartPosition; } }
        /// <summary>目標位置装置の平均速度</summary>
        private int targetSpeed = 1;
        /// <summary>
        /// Like every setter in this class, it assigns and notifies even when the value is
        /// unchanged.
        /// </summary>
        public int TargetSpeed { get { return this.targetSpeed; } set { this.targetSpeed = value; OnPropertyChanged(() => TargetSpeed); } }
        /// <summary>目標位置装置の平均速度に到達までの時間</summary>
        private int speedTime = 1;
        public int SpeedTime { get { return this.speedTime; } set { this.speedTime = value; OnPropertyChanged(() => SpeedTime); } }
        /// <summary>目標位置装置到達後の待機時間</summary>
        private int waitTime = 100;
        /// <summary>
        /// Defaults to 100. TaskAIStep waits WaitTime minus 100 milliseconds, so the default adds
        /// no extra wait.
        /// </summary>
        public int WaitTime { get { return this.waitTime; } set { this.waitTime = value; OnPropertyChanged(() => WaitTime); } }
        /// <summary>開始位置になるまでの待機速度</summary>
        private int preSpeed = 1;
        public int PreSpeed { get { return this.preSpeed; } set { this.preSpeed = value; OnPropertyChanged(() => PreSpeed); } }
        /// <summary>開始位置が移動速度に到達までの時間</summary>
        private int preSpeedTime = 1;
        public int PreSpeedTime { get { return this.preSpeedTime; } set { this.preSpeedTime = value; OnPropertyChanged(() => PreSpeedTime); } }
    }
}
