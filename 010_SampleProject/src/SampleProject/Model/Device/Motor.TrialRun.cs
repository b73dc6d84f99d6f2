/*
 * Runs the trial-run motions as a state machine driven by a System.Threading.Timer that ticks
 * every 50 ms on a thread-pool thread. Commands and ServoON change the state on the caller's
 * thread, and Cycle changes it on the timer thread. Both hold trialRunLock and share one ComStep
 * and one lazily built table of tasks keyed by MotorStatus. After each response, UpdatePosition
 * copies the position and, during a limit-setting jog, widens MovementMax or MovementMin. Events
 * about stops and range changes go through Raise, which posts them to the SynchronizationContext
 * captured when the Motor was built.
 */
namespace SampleProject.Model.Device
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Threading;
    using SampleProject.Drivers.PANATERM7.A6Command;
    using SampleProject.Model.AITuning;
    using SampleProject.Model.TrialRun;
    using SampleProject.Types.Enums;
    using static SampleProject.Drivers.WELVAREX7.Enums;
    using Parameter = SampleProject.Model.ParameterSettings.Parameter;

    /// <summary>
    /// 試運転（ジョグ・ステップ・往復・原点復帰・AIステップ・サーボON/OFF）の状態機械。
    /// 各動作は Model/TrialRun のタスク（MotorTaskBase）が行い、このクラスは周期的に
    /// 現在のタスクの Proccess を呼んで状態を進める。
    /// </summary>
    /// <remarks>
    /// The cycle is: a command (Jog, Step, ...) asks the task of the new status whether it may
    /// start from the current status (CanTransit), gives it its parameters (SetStatus) and calls
    /// PreProccess. Every cycle then calls Proccess with one shared ComStep; while the task
    /// returns its own status it keeps running. When it returns another status, PostProccess is
    /// called and its result becomes the new status (the task of that status runs next). A
    /// status with no task (Error) stops the cycle until the next command.
    /// </remarks>
    public partial class Motor
    {
        /// <summary>試運転の周期（ms）</summary>
        public const int TrialRunCycleMilliseconds = 50;

        /// <summary>連続往復のときの往復回数（止めるまで続く）</summary>
        private const int ContinuousRoundTripCount = int.MaxValue / 2;

        /// <summary>
        /// Guards tasks, activeTask, State and the shared ComStep between the callers' thread and
        /// the timer thread; every command's state change and every Cycle body holds it.
        /// </summary>
        private readonly object trialRunLock = new object();
        /// <summary>
        /// Captured when the Motor is constructed. On a thread with no context it is null, and
        /// Raise then calls handlers on the calling thread.
        /// </summary>
        private readonly SynchronizationContext eventContext = SynchronizationContext.Current;
        /// <summary>
        /// Null until EnsureTasks runs on the first ServoON or command. Error has no entry, and
        /// that absence is how Begin and Cycle recognise a status with no task.
        /// </summary>
        private Dictionary<MotorStatus, MotorTaskBase> tasks;
        private MotorTaskBase activeTask;
        /// <summary>
        /// One object is handed to every task in turn and to the SERVO_ON send, so whatever one
        /// call leaves in it is what the next call sees.
        /// </summary>
        private ComStep sharedComStep;
        /// <summary>
        /// Null while no cycle runs. StartCycle creates it only when it is null, so repeated
        /// commands never start a second timer.
        /// </summary>
        private Timer trialRunTimer;
        private bool isInCycle;
        /// <summary>
        /// True only while a jog or origin return started from the limit-setting screen runs. It
        /// lets UpdatePosition widen the range and lets Cycle raise PositionResetEndEvent, and
        /// Cycle clears it when that motion ends.
        /// </summary>
        private bool isLimitSettingJog;
        private MotorStatus state = MotorStatus.ServoOFF;
        /// <summary>
        /// Backing fields of MovementMax and MovementMin; UpdatePosition writes them directly when
        /// a limit-setting jog passes an end.
        /// </summary>
        private int movementMax;
        private int movementMin;

        /// <summary>回転動作（ジョグ・ステップ・往復・原点復帰・AIステップ）が止まったとき</summary>
        public event ServoAmp.ParamEventHandler StopRotatedHandler;

        /// <summary>パラメータ読込みが完了したとき</summary>
        public event ServoAmp.ParamEventHandler ReadParamCompleted;

        /// <summary>パラメータ書込みが完了したとき</summary>
        public event ServoAmp.ParamEventHandler WriteParamCompleted;

        /// <summary>動作範囲が変わったとき（最大, 最小, 現在位置）</summary>
        public event Action<int, int, int> MovingRangeChangeEventHandler;

        /// <summary>動作範囲の最大または最小が変わったとき（最大側か, 最大, 最小, 現在位置）</summary>
        public event Action<bool, int, int, int> AITuningMovingRangeChangeEventHandler;

        /// <summary>速度・加減速時間の範囲が変わったとき（範囲は固定なので、今は出ない）</summary>
        public event Action UpdateLimitSpeedEventHandler;

        /// <summary>制限設定の原点復帰が終わったとき</summary>
        public event Action PositionResetEndEvent;

        /// <summary>試運転の状態</summary>
        public MotorStatus State
        {
            get { return this.state; }
            private set { this.state = value; }
        }

        /// <summary>試運転画面で使われているか</summary>
        public bool IsTrialRunMode { get; set; }

        /// <summary>制限設定のジョグで動作範囲を広げずに保つか</summary>
        public bool IsKeepMovementRange { get; set; }

        /// <summary>連続往復運転をするか（しないときはステップ1回）</summary>
        public bool IsContinuousRun { get; set; }

        /// <summary>動作範囲の最大（指令単位）</summary>
        public int MovementMax
        {
            get { return this.movementMax; }
            set { this.movementMax = value; }
        }

        /// <summary>動作範囲の最小（指令単位）</summary>
        public int MovementMin
        {
            get { return this.movementMin; }
            set { this.movementMin = value; }
        }

        /// <summary>ステップ・往復の移動量</summary>
        public int Movement { get; set; }

        /// <summary>往復の停止時間（ms）</summary>
        public int WaitTime { get; set; }

        /// <summary>ジョグ速度</summary>
        public int JogSpeed { get; set; }

        /// <summary>ジョグの加減速時間</summary>
        public int SpeedTime { get; set; }

        /// <summary>ステップ速度</summary>
        public int StepSpeed { get; set; }

        /// <summary>ステップの加減速時間</summary>
        public int StepSpeedTime { get; set; }

        /// <summary>制限設定画面のジョグ速度</summary>
        public int LimitJogSpeed { get; set; }

        /// <summary>制限設定画面の加減速時間</summary>
        public int LimitSpeedTime { get; set; }

        /// <summary>
        /// 速度の下限。The step command carries the speed in a 16-bit field (the tasks take it as
        /// short), so the range is that field's: no product range is known to the program.
        /// </summary>
        public int JogSpeedMin { get; } = 0;

        /// <summary>速度の上限（既定は16ビットの欄の上限）</summary>
        public int JogSpeedMax { get; } = short.MaxValue;

        /// <summary>加減速時間の下限</summary>
        public int SpeedTimeMin { get; } = 0;

        /// <summary>加減速時間の上限（既定は16ビットの欄の上限）</summary>
        public int SpeedTimeMax { get; } = short.MaxValue;

        /// <summary>回転中か（ジョグ、またはステップ系で移動中）</summary>
        public bool IsRotate
        {
            get
            {
                switch (this.State)
                {
                    case MotorStatus.Jog:
                    case MotorStatus.RunZphase:
                        return true;
                    case MotorStatus.Step:
                    case MotorStatus.RoundTrip:
                    case MotorStatus.PositionReset:
                    case MotorStatus.AIStep:
                        // With no active task the sub state counts as Prepare, so these statuses
                        // report not rotating until a task reaches a moving sub state.
                        var sub = this.activeTask?.SubState ?? STEPStatus.Prepare;
                        return sub == STEPStatus.Moving || sub == STEPStatus.Resuming || sub == STEPStatus.Order;
                    default:
                        return false;
                }
            }
        }

        /// <summary>一時停止中（または一時停止の処理中）か</summary>
        public bool IsPausing
        {
            get
            {
                switch (this.State)
                {
                    case MotorStatus.Step:
                    case MotorStatus.RoundTrip:
                    case MotorStatus.PositionReset:
                    case MotorStatus.AIStep:
                        // Uses the same Prepare fallback as IsRotate, so with no task these
                        // statuses report not paused.
                        var sub = this.activeTask?.SubState ?? STEPStatus.Prepare;
                        return sub == STEPStatus.Pause || sub == STEPStatus.ExecPause || sub == STEPStatus.Pausing;
                    default:
                        return false;
                }
            }
        }

        /// <summary>Z相原点サーチ中か</summary>
        public bool IsZPhaseSearchMode => this.State == MotorStatus.ServoOnZphase || this.State == MotorStatus.RunZphase;

        /// <summary>ソフトリセットで反映されるパラメータがあり、表示を更新できるか</summary>
        public bool CanUpdateParameterBySoftReset()
        {
            // Example: a single parameter with RebootAttribute.Reset gives true; an empty list
            // gives false.
            return this.SettingParameters.Any(p => p.RebootAttribute == RebootAttribute.Reset);
        }

        /// <summary>サーボON（試運転の停止状態にする）</summary>
        /// <param name="error">できなかった理由</param>
        /// <returns>サーボONできたか</returns>
        public bool ServoON(ref ServoOnError error)
        {
            // Checked before the lock, so an offline motor fails at once without building the
            // tasks.
            if (this.Comm == null || !this.IsOnline)
            {
                error = ServoOnError.Unconnected;
                return false;
            }

            lock (this.trialRunLock)
            {
                // Unlike the other commands, ServoON bypasses Begin and CanTransit: after its own
                // SERVO_ON send it moves to Stop from whatever State is current.
                this.EnsureTasks();
                var comStep = this.sharedComStep;
                comStep.Mode = ComStepMode.SERVO_ON;
                var sent = this.Comm.SendCommandForGetMotorError(comStep);
                // The order decides the reason. A failed send with no error code is a command
                // error; otherwise the first flag found wins. For example, a response with both
                // ResultIsUsed and ResultIsModeError set gives Used.
                error = !sent && comStep.ErrorResultCode == 0 ? ServoOnError.CommandError
                    : comStep.ResultIsUsed ? ServoOnError.Used
                    : comStep.ResultIsNotServoReady ? ServoOnError.NotServoReady
                    : comStep.ResultIsExternalServoOn ? ServoOnError.ExternalServoOn
                    : comStep.ResultIsRS485Error ? ServoOnError.RS485Error
                    : comStep.ResultIsCommandError ? ServoOnError.CommandError
                    : comStep.ResultIsModeError ? ServoOnError.ModeError
                    : ServoOnError.None;
                if (error != ServoOnError.None)
                {
                    return false;
                }

                // The position is taken from the SERVO_ON response, so CurrentPosition is current
                // before the first motion command.
                this.UpdatePosition(comStep);
                this.activeTask = this.tasks[MotorStatus.Stop];
                this.activeTask.PreProccess(ref comStep);
                this.State = MotorStatus.Stop;
                this.IsServoOn = true;
                // The timer starts only here; a failed ServoON leaves State, activeTask and the
                // timer unchanged.
                this.StartCycle();
                return true;
            }
        }

        /// <summary>サーボOFF（どの状態からでも）</summary>
        public bool ServoOFF()
        {
            // No parameter is passed; the ServoOFF task's CanTransit decides whether it can start
            // from the current State. Setting IsServoOn false raises ServoStateChangeEvent only if
            // the motor was on.
            var started = this.Begin(MotorStatus.ServoOFF, null);
            if (started)
            {
                this.IsServoOn = false;
                // Invoked directly on the caller's thread, not through Raise.
                this.ServoOffEvent?.Invoke(this, false, false);
            }

            return started;
        }

        /// <summary>ジョグ（試運転画面）</summary>
        /// <param name="direction">方向</param>
        /// <param name="isLimitMoving">動作範囲の端で止めるか</param>
        public bool Jog(MotorRotateDirection direction, bool isLimitMoving)
        {
            // Cleared first, so a jog from the trial-run screen never widens the range, even if
            // the flag was left set.
            this.isLimitSettingJog = false;
            return this.Begin(MotorStatus.Jog, new TaskJog.TaskParameterJog(
                direction, (short)this.JogSpeed, (short)this.SpeedTime, this.CurrentPosition, isLimitMoving, this.MovementMax, this.MovementMin));
        }

        /// <summary>
        /// ジョグ（制限設定画面）。動作範囲を保つ設定でなければ、到達した位置まで動作範囲を広げる。
        /// </summary>
        public bool JogForLimitSetting(MotorRotateDirection direction, bool isLimitMoving)
        {
            var started = this.Begin(MotorStatus.Jog, new TaskJog.TaskParameterJog(
                direction, (short)this.LimitJogSpeed, (short)this.LimitSpeedTime, this.CurrentPosition, isLimitMoving, this.MovementMax, this.MovementMin));
            // Set from Begin's result, so a jog refused by CanTransit leaves the flag false.
            this.isLimitSettingJog = started;
            return started;
        }

        /// <summary>ステップ動作（移動量 Movement）</summary>
        public bool Step(MotorRotateDirection direction)
        {
            // Speeds and times are cast to short, and in the default unchecked context a value
            // above 32767 wraps. For example, (short)40000 is -25536, which is why JogSpeedMax and
            // SpeedTimeMax stop at short.MaxValue.
            return this.Begin(MotorStatus.Step, new TaskStep.TaskParameterStep(
                direction, this.Movement, (short)this.StepSpeed, (short)this.StepSpeedTime, this.MovementMax, this.MovementMin));
        }

        /// <summary>連続往復動作（止めるまで）</summary>
        public bool RoundTrip(MotorRotateDirection direction)
        {
            // The step settings are passed with ContinuousRoundTripCount as the number of trips.
            return this.Begin(MotorStatus.RoundTrip, new TaskRoundTrip.TaskParameterRoundTrip(
                this.MovementMin, this.MovementMax, (short)this.StepSpeed, (short)this.StepSpeedTime,
                this.Movement, direction, this.WaitTime, ContinuousRoundTripCount));
        }

        /// <summary>AIチューニングの動作パターンでステップ動作する</summary>
        public bool AIStep(RunningPattern runningPattern)
        {
            return this.Begin(MotorStatus.AIStep, new TaskAIStep.TaskParameterAIStep(runningPattern, this.MovementMax, this.MovementMin));
        }

        /// <summary>原点復帰（ジョグの速度で）</summary>
        public bool PositionResetForJog()
        {
            this.isLimitSettingJog = false;
            return this.Begin(MotorStatus.PositionReset, new TaskPositionReset.TaskParameterPositionReset((short)this.JogSpeed, (short)this.SpeedTime));
        }

        /// <summary>原点復帰（ステップの速度で）</summary>
        public bool PositionResetForStep()
        {
            this.isLimitSettingJog = false;
            return this.Begin(MotorStatus.PositionReset, new TaskPositionReset.TaskParameterPositionReset((short)this.StepSpeed, (short)this.StepSpeedTime));
        }

        /// <summary>原点復帰（制限設定の速度で、終わると PositionResetEndEvent）</summary>
        public bool PositionResetForLimitSetting()
        {
            var started = this.Begin(MotorStatus.PositionReset, new TaskPositionReset.TaskParameterPositionReset((short)this.LimitJogSpeed, (short)this.LimitSpeedTime));
            // Taken from Begin's result, so Cycle raises PositionResetEndEvent only for an origin
            // return that really started here.
            this.isLimitSettingJog = started;
            return started;
        }

        /// <summary>停止（動作中のタスクが止め終わるまで状態は変わらない）</summary>
        public void Stop()
        {
            lock (this.trialRunLock)
            {
                this.EnsureTasks();
                // The running task says which status comes next. If that is still the current
                // State, the task is still stopping and a later Cycle completes the move. With no
                // task, for example after Error, Begin goes to Stop, subject to the Stop task's
                // CanTransit.
                var next = this.activeTask == null ? MotorStatus.Stop : this.activeTask.Stop();
                if (next != this.State)
                {
                    // Begin takes trialRunLock again, which works because Monitor locks are
                    // re-entrant on the same thread.
                    this.Begin(next, null);
                }
            }
        }

        /// <summary>一時停止</summary>
        public void Pause()
        {
            lock (this.trialRunLock)
            {
                // Does nothing when no task is active; any state change comes from later cycles.
                this.activeTask?.Pause();
            }
        }

        /// <summary>一時停止からの再開（現在のステップ速度・移動量・停止時間で）</summary>
        public ResumeResult Resume()
        {
            lock (this.trialRunLock)
            {
                if (this.activeTask == null)
                {
                    return ResumeResult.InvalidOperation;
                }

                // StepSpeed, StepSpeedTime, Movement and WaitTime are read at the time of this
                // call, not the values the motion started with.
                return this.activeTask.Resume((short)this.StepSpeed, (short)this.StepSpeedTime, this.Movement, this.WaitTime);
            }
        }

        /// <summary>試運転の状態機械を止めてサーボOFF状態にする（コマンドは送らない）</summary>
        public void ForceServoOFF()
        {
            lock (this.trialRunLock)
            {
                // Only local state is reset and nothing is sent. IsServoOn, the tasks and the
                // shared ComStep are kept.
                this.trialRunTimer?.Dispose();
                this.trialRunTimer = null;
                this.activeTask = null;
                this.State = MotorStatus.ServoOFF;
                this.isLimitSettingJog = false;
            }
        }

        /// <summary>試運転の周期を止める（切断時）</summary>
        public void StopTrialRunCycle()
        {
            lock (this.trialRunLock)
            {
                // State and activeTask are kept, so the next command restarts the timer from the
                // same State.
                this.trialRunTimer?.Dispose();
                this.trialRunTimer = null;
            }
        }

        private void EnsureTasks()
        {
            if (this.tasks != null)
            {
                return;
            }

            // Every task receives the Comm present at the first call; a Comm assigned later does
            // not reach these tasks.
            this.tasks = new Dictionary<MotorStatus, MotorTaskBase>
            {
                { MotorStatus.ServoOFF, new TaskServoOFF(this.Comm) },
                { MotorStatus.Stop, new TaskStop(this.Comm) },
                { MotorStatus.Jog, new TaskJog(this.Comm) },
                { MotorStatus.Step, new TaskStep(this.Comm) },
                { MotorStatus.RoundTrip, new TaskRoundTrip(this.Comm) },
                { MotorStatus.PositionReset, new TaskPositionReset(this.Comm) },
                { MotorStatus.ServoOnZphase, new TaskServoOnZphase(this.Comm) },
                { MotorStatus.RunZphase, new TaskRunZphase(this.Comm) },
                { MotorStatus.AIStep, new TaskAIStep(this.Comm) },
            };
            // Seeded with the current position, so the first task starts from where the motor was
            // last seen.
            this.sharedComStep = new ComStep(this.AxisNo) { CurrentPosition = this.CurrentPosition };
        }

        /// <summary>指定した状態のタスクを始める（始められる状態でなければ false）</summary>
        private bool Begin(MotorStatus status, TaskParameterBase parameter)
        {
            if (this.Comm == null)
            {
                return false;
            }

            lock (this.trialRunLock)
            {
                this.EnsureTasks();
                // Example: Begin(MotorStatus.Error, null) finds no task, clears activeTask and
                // sets State to Error without any CanTransit check; Cycle then returns early on
                // each tick.
                if (!this.tasks.TryGetValue(status, out var task))
                {
                    // Error has no task: the motor just waits there for the next command.
                    this.activeTask = null;
                    this.State = status;
                    return true;
                }

                // The task for the new status is asked with the current State, so each task holds
                // its own entry rule.
                if (!task.CanTransit(this.State))
                {
                    return false;
                }

                // A null parameter, as from ServoOFF or Stop, keeps whatever SetStatus last gave
                // this task.
                if (parameter != null)
                {
                    task.SetStatus(parameter);
                }

                var comStep = this.sharedComStep;
                // PreProccess runs before activeTask and State change, so if it throws, the
                // previous task and status remain.
                task.PreProccess(ref comStep);
                this.activeTask = task;
                this.State = status;
                this.StartCycle();
                return true;
            }
        }

        private void StartCycle()
        {
            if (this.trialRunTimer == null)
            {
                // A dueTime of 0 runs the first Cycle at once on a thread-pool thread, and then
                // every 50 ms.
                this.trialRunTimer = new Timer(_ => this.Cycle(), null, 0, TrialRunCycleMilliseconds);
            }
        }

        /// <summary>1周期：現在のタスクを進め、終わったら次の状態へ移る</summary>
        private void Cycle()
        {
            MotorStatus before;
            MotorStatus after;
            lock (this.trialRunLock)
            {
                // Skips when no task is active, for example in Error; the timer may keep ticking
                // until it is disposed.
                if (this.isInCycle || this.activeTask == null)
                {
                    return;
                }

                this.isInCycle = true;
                try
                {
                    before = this.State;
                    var comStep = this.sharedComStep;
                    var next = this.activeTask.Proccess(ref comStep);
                    this.UpdatePosition(comStep);
                    if (next != before)
                    {
                        // Error skips PostProccess, so the finishing task is not asked for a
                        // follow-up status; because Error has no task, activeTask then becomes
                        // null.
                        if (next != MotorStatus.Error)
                        {
                            next = this.activeTask.PostProccess(ref comStep);
                        }

                        this.State = next;
                        // A status missing from tasks leaves activeTask null, which halts later
                        // cycles until Begin or ServoON sets a task.
                        this.activeTask = this.tasks.TryGetValue(next, out var nextTask) ? nextTask : null;
                        this.activeTask?.PreProccess(ref comStep);
                    }

                    after = this.State;
                    // Example: when Stop turns into ServoOFF, the timer keeps running for one more
                    // cycle. If the ServoOFF task then stays in ServoOFF, before and after are
                    // both ServoOFF and the timer is disposed.
                    if (after == MotorStatus.Error || (after == MotorStatus.ServoOFF && before == MotorStatus.ServoOFF))
                    {
                        // Nothing more to send until the next command.
                        this.trialRunTimer?.Dispose();
                        this.trialRunTimer = null;
                    }
                }
                finally
                {
                    // Reset even when a task throws.
                    this.isInCycle = false;
                }
            }

            // Runs after the lock is released and only when a rotating status has just ended. For
            // example, Jog to Stop raises StopRotatedHandler, while Stop to ServoOFF does not.
            if (before != after && IsRotateStatus(before))
            {
                // The flag is read and cleared together, so PositionResetEndEvent fires only for
                // the origin return started by PositionResetForLimitSetting.
                var wasLimitSetting = this.isLimitSettingJog;
                this.isLimitSettingJog = false;
                // SettingParameters is read when the posted delegate runs, not at this point.
                this.Raise(() => this.StopRotatedHandler?.Invoke(this, new ParameterArgs { Parameters = this.SettingParameters }));
                if (before == MotorStatus.PositionReset && wasLimitSetting)
                {
                    this.Raise(() => this.PositionResetEndEvent?.Invoke());
                }
            }
        }

        /// <summary>
        /// Unlike IsRotate, this looks only at the status, never the sub state, and it leaves out
        /// RunZphase, so ending a Z-phase run raises no stop event.
        /// </summary>
        private static bool IsRotateStatus(MotorStatus status)
        {
            switch (status)
            {
                case MotorStatus.Jog:
                case MotorStatus.Step:
                case MotorStatus.RoundTrip:
                case MotorStatus.PositionReset:
                case MotorStatus.AIStep:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>応答の位置を取り込み、制限設定のジョグなら動作範囲を広げる</summary>
        private void UpdatePosition(ComStep comStep)
        {
            // Called every cycle and by ServoON, so CurrentPositionBefore holds the position from
            // the previous response.
            this.CurrentPositionBefore = this.CurrentPosition;
            this.CurrentPosition = comStep.CurrentPosition;
            // Cycle calls this before changing State, so the cycle in which a jog ends can still
            // widen the range.
            if (!this.isLimitSettingJog || this.IsKeepMovementRange || this.State != MotorStatus.Jog)
            {
                return;
            }

            // Example: with a range of -1000..1000, a response at 1200 sets the max to 1200 and
            // raises both events with max 1200, min -1000 and position 1200, the second one with
            // true. A later response at 1100 changes nothing.
            var current = comStep.CurrentPosition;
            if (current > this.movementMax)
            {
                this.movementMax = current;
                // Copied into locals so the posted handlers get the range as it was at this step,
                // not as it is when they run.
                int max = this.movementMax, min = this.movementMin;
                this.Raise(() => this.MovingRangeChangeEventHandler?.Invoke(max, min, current));
                this.Raise(() => this.AITuningMovingRangeChangeEventHandler?.Invoke(true, max, min, current));
            }
            else if (current < this.movementMin)
            {
                this.movementMin = current;
                int max = this.movementMax, min = this.movementMin;
                this.Raise(() => this.MovingRangeChangeEventHandler?.Invoke(max, min, current));
                this.Raise(() => this.AITuningMovingRangeChangeEventHandler?.Invoke(false, max, min, current));
            }
        }

        /// <summary>イベントは作成したスレッド（画面のスレッド）で出す</summary>
        private void Raise(Action raise)
        {
            if (this.eventContext != null)
            {
                // Post queues the call without waiting for it, so the handler runs later on the
                // context's thread.
                this.eventContext.Post(_ => raise(), null);
            }
            else
            {
                // Runs on the calling thread, and when called from UpdatePosition that is still
                // inside trialRunLock.
                raise();
            }
        }
    }
}
