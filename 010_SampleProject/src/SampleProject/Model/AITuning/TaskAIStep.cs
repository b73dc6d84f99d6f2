/*
 * Drives one AI tuning motion as a state machine that the caller advances by calling Proccess
 * repeatedly, after SetStatus has supplied a TaskParameterAIStep. From Prepare, a run jogs to the
 * pattern's start position at the pre speed, stays in Moving until the drive reports no motion,
 * then stays in Waiting for the pattern's wait time. Order then sends the jog from start to stop,
 * Moving follows again, and ExecStop sends an emergency stop and ends with MotorStatus.Stop. Pause
 * and Resume pass through ExecPause, Pausing, Pause and Resuming, and resuming jogs the remaining
 * distance to whichever target was active. Each step fills the shared ComStep and sends it through
 * Com; a failed send gives Error, and a position outside MovementMin to MovementMax stops the
 * motion.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Logs;
using SampleProject.Model.TrialRun;
using SampleProject.Types.Enums;
using System;
using System.Diagnostics;

namespace SampleProject.Model.AITuning
{
    /// <summary>
    /// AIチューニングで利用するタスクのモデル
    /// </summary>
    public class TaskAIStep : MotorTaskBase
    {
        #region 定数
        /// <summary>
        /// Times the wait between reaching the start position and the main move. It is restarted in
        /// Running and checked in Wait.
        /// </summary>
        private readonly Stopwatch stopwatch;
        #endregion

        #region フィールド
        /// <summary> 動作パラメータ </summary>
        private TaskParameterAIStep paramStep = null;
        /// <summary> 移動開始位置へ移動中 </summary>
        private bool isPreMoving = false;
        /// <summary>
        /// Direction of the latest jog, recomputed before every jog command.
        /// </summary>
        private MotorRotateDirection direction;
        /// <summary> 移動開始位置保持 </summary>
        private int startPosition;
        /// <summary> 現在のステータス </summary>
        private STEPStatus status;
        #endregion

        #region プロパティ
        /// <summary>
        /// Exposes the internal step state so callers can follow progress within the AIStep task.
        /// </summary>
        public override STEPStatus SubState { get { return status; } }
        #endregion

        #region メソッド
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public TaskAIStep(ICom com) : base(com)
        {
            this.stopwatch = new Stopwatch();
        }

        /// <summary>
        /// 遷移判定
        /// </summary>
        /// <param name="activeStatus"></param>
        /// <returns></returns>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            // The task can only be entered from the stopped state.
            if (activeStatus == MotorStatus.Stop)
            {
                return true;
            }
            
            return false;
        }
        
        /// <summary>
        /// 後処理
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // The status is reset to Prepare before the checks below, so with parameters set the
            // Prepare entry matches and this returns Stop.
            status = STEPStatus.Prepare;

            if (paramStep == null)
            {
                return MotorStatus.Stop;
            }

            if (status == STEPStatus.ExecStop || status == STEPStatus.Prepare || status == STEPStatus.Pause
                || status == STEPStatus.Moving || status == STEPStatus.Order || status == STEPStatus.Waiting)
            {
                return MotorStatus.Stop;
            }

            // 想定外
            P7Log.Print(P7LogTypes.Exception, $"status is unknown s:{status}");
            throw new InvalidOperationException($"status is unknown s:{status}");
        }
        
        /// <summary>
        /// 前処理
        /// </summary>
        /// <param name="comStep"></param>
        public override void PreProccess(ref ComStep comStep)
        {
            // 処理なし
        }
        
        /// <summary>
        /// 内部処理
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            if (paramStep == null)
            {
                // Without parameters each cycle reports Error; this includes the case where
                // SetStatus received another parameter type.
                return MotorStatus.Error;
            }

            // 即座に切り替え可能かどうか
            if (paramStep.MovementMax <= paramStep.MovementMin)
            {
                // 禁則事項なので、場合わけしたり、判定処理を入れたり
                if (isPreMoving)
                {
                    // When MovementMax is not above MovementMin the bound check is skipped and the
                    // state is forced on every cycle: to Order while the move to start is still
                    // flagged, otherwise to Waiting.
                    status = STEPStatus.Order;
                }
                else
                {
                    status = STEPStatus.Waiting;
                }
            }
            else
            {
                // 禁則判定
                if (paramStep.IsStepRotate(ref comStep) == false)
                {
                    // Outside the movement bounds the drive gets an emergency stop, and the task
                    // reports Stop whatever the send returned.
                    Stop(ref comStep);
                    return MotorStatus.Stop;
                }
            }

            bool result = true;
            // Each handler sends at most one command and may set the next state, so one Proccess
            // call advances the motion by one step.
            switch (status)
            {
                case STEPStatus.Prepare:
                    result = Prepare(ref comStep);
                    break;

                case STEPStatus.Moving:
                    result = Running(ref comStep);
                    break;

                case STEPStatus.Waiting:
                    result = Wait(ref comStep);
                    break;

                case STEPStatus.Order:
                    result = Order(ref comStep);
                    break;

                case STEPStatus.Pause:
                    result = Pause(ref comStep);
                    break;

                case STEPStatus.Resuming:
                    result = Resume(ref comStep);
                    break;

                // ExecStop ends the task: a failed stop command reports Error, otherwise Stop.
                case STEPStatus.ExecStop:
                    if (Stop(ref comStep) == false)
                    {
                        return MotorStatus.Error;
                    }
                    return MotorStatus.Stop;

                case STEPStatus.ExecPause:
                    result = Pausing(ref comStep);
                    break;

                case STEPStatus.Pausing:
                    result = Stopping(ref comStep);
                    break;

                default:
                    break;
            }

            // Handlers return their send or poll result, so any failed command becomes Error,
            // while success keeps the task running as AIStep.
            if (result == false)
            {
                return MotorStatus.Error;
            }

            return MotorStatus.AIStep;
        }
        
        /// <summary>
        /// ステータスを設定する
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // The as cast leaves paramStep null for any other parameter type.
            paramStep = parameter as TaskParameterAIStep;
        }

        /// <summary>
        /// 一時停止
        /// </summary>
        public override void Pause()
        {
            // Only requests a pause; the next Proccess call sends the hold command through
            // Pausing.
            status = STEPStatus.ExecPause;
        }

        /// <summary>
        /// 再開
        /// </summary>
        /// <returns></returns>
        public override ResumeResult Resume(short stepSpeed, short stepSpeedTime, int movement, int waitTime)
        {
            // Accepted only once the pause has fully settled in Pause; the jog itself is sent on
            // the next Proccess call.
            if(status != STEPStatus.Pause)
            {
                return ResumeResult.InvalidOperation;
            }

            status = STEPStatus.Resuming;
            return ResumeResult.Success;
        }
        #endregion
        #region 処理関数
        /// <summary>
        /// モジュール状態遷移を行わない状態での準備
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Prepare(ref ComStep comStep)
        {
            if (paramStep == null)
            {
                return false;
            }

            // Records where this motion began. isPreMoving marks that the current jog targets the
            // pattern's start position rather than its stop position.
            startPosition = comStep.CurrentPosition;
            isPreMoving = true;
            
            // Moving is set before the bound check so a successful jog is followed by polling; an
            // out-of-bounds position replaces it with ExecStop.
            status = STEPStatus.Moving;

            // 禁則判定
            if (paramStep.IsStepRotate(ref comStep) == true)
            {
                // 速度
                direction = paramStep.RunningPattern.StartPosition < comStep.CurrentPosition ? MotorRotateDirection.Minus : MotorRotateDirection.Plus;
                // Jogs toward the start position by the absolute distance; for example, current
                // 500 and start 200 give direction Minus and a distance of 300.
                RotateMotor(ref comStep, direction, Math.Abs(paramStep.RunningPattern.StartPosition - comStep.CurrentPosition), (short)paramStep.RunningPattern.PreSpeed, (short)paramStep.RunningPattern.PreSpeedTime);
            }
            else
            {
                status = STEPStatus.ExecStop;
            }

            return true;
        }

        /// <summary>
        /// Sends the main move from start to stop at TargetSpeed and SpeedTime. Direction comes
        /// from the order of StartPosition and StopPosition, and the distance is the absolute
        /// MoveAmount; for example, start 200 and stop 50 give Minus and 150.
        /// </summary>
        private bool Order(ref ComStep comStep)
        {
            if (paramStep == null)
            {
                return false;
            }

            status = STEPStatus.Moving;

            // 禁則判定
            if (paramStep.IsStepRotate(ref comStep) == true)
            {
                // 速度
                direction = paramStep.RunningPattern.StartPosition < paramStep.RunningPattern.StopPosition ? MotorRotateDirection.Plus : MotorRotateDirection.Minus;
                RotateMotor(ref comStep, direction, Math.Abs(paramStep.RunningPattern.MoveAmount), (short)paramStep.RunningPattern.TargetSpeed, (short)paramStep.RunningPattern.SpeedTime);
            }
            else
            {
                status = STEPStatus.ExecStop;
            }

            return true;
        }
        
        /// <summary>
        /// 実行中の待機
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Running(ref ComStep comStep)
        {
            bool result = true;

            // 通信実行 Getのみなので、不要

            result = Poling(ref comStep);

            // 移動完了かどうか(指令位置と現在位置が一致しているかどうか)
            // 移動中：|moving|=1
            // 移動完了：|moving|=0
            if (!comStep.ResultIsMoving)
            {
                // State changes depend only on ResultIsMoving, and a failed poll still lets them
                // happen but makes Proccess report Error. A finished pre-move starts the wait
                // timer and goes to Waiting, while a finished main move goes to ExecStop so the
                // next cycle sends the stop.
                if (isPreMoving)
                {
                    // のこりの移動を実施
                    isPreMoving = false;
                    stopwatch.Restart();

                    status = STEPStatus.Waiting;
                    return result;
                }

                // 配置場所に移動完了
                status = STEPStatus.ExecStop;
            }
            return result;
        }

        /// <summary>
        /// 待機処理
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Wait(ref ComStep comStep)
        {
            // 通信実行 Getのみなので、不要
            bool result = Poling(ref comStep);

            // waitTime により待機
            int waitMsec = paramStep.RunningPattern.WaitTime - 100;

            // The threshold is WaitTime minus 100 ms. For example, 500 gives 400 ms, and the
            // default 100 gives 0, so the first check after any elapsed time moves on to Order.
            if (stopwatch.ElapsedMilliseconds > waitMsec)
            {
                stopwatch.Stop();
                status = STEPStatus.Order;
            }

            return result;
        }
        /// <summary>
        /// Sends a servo-on command with zero move, speed and ramp time. Stopping then polls until
        /// the drive reports no motion before entering Pause.
        /// </summary>
        private bool Pausing(ref ComStep comStep)
        {
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var result = Com.SendCommandForGetMotorError(comStep);
            status = STEPStatus.Pausing;
            return result;
        }
        private bool Stopping(ref ComStep comStep)
        {
            bool result = Poling(ref comStep);
            if(!comStep.ResultIsMoving)
            {
                status = STEPStatus.Pause;
            }

            return result;
        }

        /// <summary>
        /// While paused, each cycle only polls. The state stays Pause until Resume sets Resuming,
        /// and a failed poll reports Error.
        /// </summary>
        private bool Pause(ref ComStep comStep)
        {
            bool result = Poling(ref comStep);
            if (result)
            {
                status = STEPStatus.Pause;
            }

            return result;
        }

        /// <summary>
        /// Recomputes the jog from the current position to whichever target was active: the start
        /// position at pre speed while isPreMoving is set, otherwise the stop position at target
        /// speed. For example, paused at 120 on the way to stop position 50 gives Minus and a
        /// distance of 70.
        /// </summary>
        private bool Resume(ref ComStep comStep)
        {
            short speed = 0;
            short speedTime = 0;
            int targetPoasition = 0;
            if (isPreMoving)
            {
                speed = (short)paramStep.RunningPattern.PreSpeed;
                speedTime = (short)paramStep.RunningPattern.PreSpeedTime;
                targetPoasition = paramStep.RunningPattern.StartPosition;
            }
            else
            {
                speed = (short)paramStep.RunningPattern.TargetSpeed;
                speedTime = (short)paramStep.RunningPattern.SpeedTime;
                targetPoasition = paramStep.RunningPattern.StopPosition;
            }

            int movement = Math.Abs(targetPoasition - comStep.CurrentPosition);
            direction = targetPoasition < comStep.CurrentPosition ? MotorRotateDirection.Minus : MotorRotateDirection.Plus;
            var result = RotateMotor(ref comStep, direction, movement, speed, speedTime);
            status = STEPStatus.Moving;
            return result;
        }
        /// <summary>
        /// 停止
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Stop(ref ComStep comStep)
        {
            // Emergency stop with all motion values cleared. The status stays ExecStop, so any
            // later cycle repeats the stop.
            comStep.Mode = ComStepMode.EMERGENCY_STOP;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;

            // 通信実行
            var result = Com.SendCommandForGetMotorError(comStep);

            status = STEPStatus.ExecStop;

            return result;
        }
        #endregion

        #region 共通部

        /// <summary>
        /// ポーリング処理
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Poling(ref ComStep comStep)
        {
            // 不正入力
            if (comStep == null)
            {
                // Sends a GET_ERROR_CODE query and reduces it to one flag. The result is false on
                // a null comStep, on a non-OK response with no error code, when ResultIsUsed is
                // set, or when any listed status flag is set. The response stays in comStep for
                // callers to read ResultIsMoving afterwards.
                return false;
            }

            // ①動作モードをGET_ERRORにして指令送信       
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;

            // 通信実行
            var result = Com.SendCommandForGetMotorError(comStep);

            // アラーム発生状態 => エラー終了
            if ((comStep.Result != CommandResultTypes.OkResponse) && (comStep.ErrorResultCode == 0))
            {
                result = false;
            }

            // 指令未使用状態 => エラー終了
            if (comStep.ResultIsUsed)
            {
                result = false;
            }

            // 禁止項目
            if (comStep.ResultIsNotServoReady ||
                comStep.ResultIsExternalServoOn ||
                comStep.ResultIsRS485Error ||
                comStep.ResultIsCommandError ||
                comStep.ResultIsModeError)
            {
                result = false;
            }

            return result;
        }

        /// <summary>
        /// モジュール状態遷移を行わないJOG
        /// </summary>
        /// <param name="comStep"></param>
        /// <param name="directionInfo"></param>
        /// <param name="moveValue"></param>
        /// <param name="jogSpeed"></param>
        /// <param name="speedTime"></param>
        /// <returns></returns>
        private bool RotateMotor(ref ComStep comStep, MotorRotateDirection directionInfo, int moveValue, short jogSpeed, short speedTime)
        {
            // ①動作モードを設定、各種パラメータ、さらにモジュール状態遷移無し、cmdClrで指令送信
            comStep.MoveValue = moveValue;
            // Relative jog: the distance goes in MoveValue and the direction is encoded only in
            // the mode, so callers pass an absolute distance.
            comStep.JogSpeed = jogSpeed;
            comStep.SpeedTime = speedTime;
            comStep.Mode = (directionInfo == MotorRotateDirection.Minus) ? ComStepMode.JOG_MINUS : ComStepMode.JOG_PLUS;

            // 通信実行
            return Com.SendCommandForGetMotorError(comStep);
        }
        #endregion

        /// <summary>
        /// Carries the pattern row and the allowed position window that IsStepRotate checks
        /// against.
        /// </summary>
        public class TaskParameterAIStep : TaskParameterBase
        {
            public TaskParameterAIStep(RunningPattern runningPattern, int movementMax, int movementMin)
            {
                RunningPattern = runningPattern;
                MovementMax = movementMax;
                MovementMin = movementMin;
            }
            public RunningPattern RunningPattern { get; set; }
            public int MovementMax { get; set; }
            public int MovementMin { get; set; }

            public bool IsStepRotate(ref ComStep comStep)
            {
                bool result = true;

                // 逆駆動防止
                if (comStep.CurrentPosition > MovementMax)
                {
                    result = false;
                }
                else if (comStep.CurrentPosition < MovementMin)
                {
                    result = false;
                }

                return result;
            }

        }
    }
}
