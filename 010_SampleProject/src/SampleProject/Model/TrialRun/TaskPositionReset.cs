/*
 * Drives the motor back to position zero as a state machine stepped by repeated Proccess calls,
 * with the current STEPStatus exposed through SubState. From Prepare it sends a one-shot move of
 * the absolute current position toward zero, then polls in Moving until the drive stops. It
 * finishes with an emergency stop followed by SERVO_ON polls until motion ends, when Proccess
 * returns Stop. Pause and Stop only change the state, and the matching commands go out on the next
 * Proccess. Resume takes a new speed and time constant and recomputes the move from wherever the
 * motor halted.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Types.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// 位置リセット作業クラス
    /// </summary>
    public class TaskPositionReset : MotorTaskBase
    {
        /// <summary>
        /// 位置リセットパラメータ
        /// </summary>
        private TaskParameterPositionReset paramPositionReset;

        /// <summary>
        /// 状態
        /// </summary>
        private STEPStatus status;

        /// <summary>
        /// 位置リセットパラメータクラス
        /// </summary>
        public class TaskParameterPositionReset : TaskParameterBase
        {
            #region Constructor

            public TaskParameterPositionReset(
                short jogSpeed,
                short speedTime)
            {
                JogSpeed = jogSpeed;
                SpeedTime = speedTime;
            }

            #endregion

            #region Property categories

            /// <summary>JOG速度</summary>
            public short JogSpeed { get; set; }

            /// <summary>加減速時定数</summary>
            public short SpeedTime { get; set; }

            /// <summary>
            /// A reset is needed only when the position is not exactly 0: 0 returns false, while
            /// both 5 and -5 return true.
            /// </summary>
            internal bool CanPositionReset(ref ComStep comStep)
            {
                if (comStep.CurrentPosition == 0)
                {
                    return false;
                }

                return true;
            }
            #endregion
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com"></param>
        public TaskPositionReset(ICom com) : base(com)
        {
        }

        /// <summary>
        /// 状態
        /// </summary>
        public override STEPStatus SubState => status;

        /// <summary>
        /// 状態を遷移できるか
        /// </summary>
        /// <param name="activeStatus">状態</param>
        /// <returns>遷移できるか</returns>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            switch (activeStatus)
            {
                case MotorStatus.Stop:
                    return true;
                default:
                    break;
            }

            return false;
        }

        /// <summary>
        /// 停止
        /// </summary>
        /// <returns>次の状態</returns>
        public override MotorStatus Stop()
        {
            // Only sets ExecStop; the emergency stop is sent on the next Proccess. Returning
            // PositionReset shows the task is still active until Stopping sees the motion end.
            status = STEPStatus.ExecStop;
            return MotorStatus.PositionReset;
        }

        /// <summary>
        /// プロセス後処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // Returns the state to Prepare so the next run begins with a new move. PreProccess
            // does no reset, so this call is what readies the following run.
            status = STEPStatus.Prepare;
            return MotorStatus.Stop;
        }

        /// <summary>
        /// プロセス前処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        public override void PreProccess(ref ComStep comStep)
        {
            //prepareで前処理を行う。
        }

        /// <summary>
        /// プロセス
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // Without a TaskParameterPositionReset from SetStatus, the run fails at once with
            // Error.
            if (paramPositionReset == null)
            {
                return MotorStatus.Error;
            }

            bool result = true;
            // Every state except Stopping ends at the last line, returning PositionReset while
            // result is true and Error otherwise.
            switch (status)
            {
                case STEPStatus.Prepare:
                    result = Prepare(ref comStep);
                    break;
                case STEPStatus.Moving:
                    result = Running(ref comStep);
                    break;
                case STEPStatus.Pause:
                    result = Pause(ref comStep);
                    break;
                case STEPStatus.Resuming:
                    result = Resume(ref comStep);
                    break;
                case STEPStatus.ExecStop:
                    result = ExecStop(ref comStep);
                    break;
                case STEPStatus.Stopping:
                    result = Stopping(ref comStep);
                    // Stopping is the only state that can end the run: Stop once the drive reports
                    // no motion and the SERVO_ON send succeeded, Error if the send failed.
                    if (comStep.ResultIsMoving == false)
                    {
                        return result ? MotorStatus.Stop : MotorStatus.Error;
                    }

                    break;
                case STEPStatus.ExecPause:
                    result = ExecPause(ref comStep);
                    break;
                case STEPStatus.Pausing:
                    result = Pausing(ref comStep);
                    break;

            }
            return result ? MotorStatus.PositionReset : MotorStatus.Error;
        }

        /// <summary>
        /// パラメータセット
        /// </summary>
        /// <param name="parameter">パラメータ</param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // Any other parameter type leaves paramPositionReset null, which Proccess turns into
            // Error.
            paramPositionReset = parameter as TaskParameterPositionReset;
        }

        /// <summary>
        /// 一時停止
        /// </summary>
        public override void Pause()
        {
            // Sets ExecPause; the SERVO_ON command goes out on the next Proccess, and Pausing then
            // polls until motion stops.
            status = STEPStatus.ExecPause;
        }

        /// <summary>
        /// 再開
        /// </summary>
        public override ResumeResult Resume(short stepSpeed, short stepSpeedTime, int movement, int waitTime)
        {
            // Resume is allowed only once the pause has settled in Pause; from ExecPause or
            // Pausing it returns InvalidOperation.
            if (status != STEPStatus.Pause)
            {
                return ResumeResult.InvalidOperation;
            }

            // Only the speed and time constant are taken. movement and waitTime are not used,
            // because the private Resume recomputes the distance from the current position.
            paramPositionReset.JogSpeed = stepSpeed;
            paramPositionReset.SpeedTime = stepSpeedTime;

            status = STEPStatus.Resuming;
            return ResumeResult.Success;
        }

        /// <summary>
        /// 開始（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        private bool Prepare(ref ComStep comStep)
        {
            if (paramPositionReset == null)
            {
                return false;
            }

            // The state moves to Moving before the check so that the else branch can override it
            // with ExecStop.
            status = STEPStatus.Moving;
            if (paramPositionReset.CanPositionReset(ref comStep))
            {
                // The motor moves toward zero by the absolute position: at 1500 it moves Minus by
                // 1500, and at -200 it moves Plus by 200.
                var direction = comStep.CurrentPosition > 0
                                    ? MotorRotateDirection.Minus
                                    : MotorRotateDirection.Plus;
                var moveValue = System.Math.Abs(comStep.CurrentPosition);

                // The send result is not checked here and Prepare returns true; Polling checks for
                // errors on the next call in Moving.
                RotateMotor(ref comStep, direction, moveValue, paramPositionReset.JogSpeed, paramPositionReset.SpeedTime);
            }
            else
            {
                // The motor is already at zero, so the run goes straight to the stop sequence.
                status = STEPStatus.ExecStop;
            }
            return true;
        }

        /// <summary>
        /// ポーリング（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>結果</returns>
        private bool Running(ref ComStep comStep)
        {
            // When a poll shows the motor no longer moving, the reset move is treated as done and
            // the stop sequence begins.
            var result = Polling(ref comStep);
            if (comStep != null && comStep.ResultIsMoving == false)
            {
                status = STEPStatus.ExecStop;
            }
            return result;
        }

        /// <summary>
        /// 一時停止（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>結果</returns>
        private bool Pause(ref ComStep comStep)
        {
            // In Pause the task keeps polling for errors, and the state stays Pause while the
            // polls succeed.
            var result = Polling(ref comStep);
            if (result)
            {
                status = STEPStatus.Pause;
            }
            return result;
        }

        /// <summary>
        /// 再開（自動）
        /// </summary>
        /// <returns></returns>
        private bool Resume(ref ComStep comStep)
        {
            // Same as Prepare, but recomputed from where the pause left the motor, so the resumed
            // move still ends at zero.
            status = STEPStatus.Moving;
            if (paramPositionReset.CanPositionReset(ref comStep))
            {
                var direction = comStep.CurrentPosition > 0
                                    ? MotorRotateDirection.Minus
                                    : MotorRotateDirection.Plus;
                var moveValue = System.Math.Abs(comStep.CurrentPosition);

                RotateMotor(ref comStep, direction, moveValue, paramPositionReset.JogSpeed, paramPositionReset.SpeedTime);
            }
            else
            {
                status = STEPStatus.ExecStop;
            }
            return true;
        }

        /// <summary>
        /// 停止（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool ExecStop(ref ComStep comStep)
        {
            // EMERGENCY_STOP is sent once with the move, speed and time zeroed, then Stopping
            // takes over.
            comStep.Mode = ComStepMode.EMERGENCY_STOP;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            status = STEPStatus.Stopping;

            return isSuccess;
        }

        /// <summary>
        /// 停止中（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Stopping(ref ComStep comStep)
        {
            // Sent on each call while in Stopping; Proccess ends the run when ResultIsMoving turns
            // false.
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            status = STEPStatus.Stopping;

            return isSuccess;
        }

        /// <summary>
        /// 一時停止中
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool ExecPause(ref ComStep comStep)
        {
            // Sends SERVO_ON once with zeroed move values, then moves to Pausing to wait for the
            // motor to settle.
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            status = STEPStatus.Pausing;

            return isSuccess;
        }

        /// <summary>
        /// 一時停止中（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Pausing(ref ComStep comStep)
        {
            // Polls until the drive reports no motion, then settles in Pause, where Resume becomes
            // allowed.
            var result = Polling(ref comStep);
            if (comStep != null && comStep.ResultIsMoving == false)
            {
                status = STEPStatus.Pause;
            }
            return result;
        }


        private bool RotateMotor(ref ComStep comStep, MotorRotateDirection direction, int moveValue, short jogSpeed, short speedTime)
        {
            comStep.MoveValue = moveValue;
            comStep.JogSpeed = jogSpeed;
            comStep.SpeedTime = speedTime;
            // Minus maps to MINUS_1_SHOT and every other direction maps to PLUS_1_SHOT.
            comStep.Mode = direction == MotorRotateDirection.Minus
                                ? ComStepMode.MINUS_1_SHOT
                                : ComStepMode.PLUS_1_SHOT;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);
            return isSuccess;
        }

        /// <summary>
        /// A null comStep fails without sending anything. Otherwise a GET_ERROR_CODE poll fails if
        /// the send fails, if Result is not OK while ErrorResultCode is 0, or if any of the six
        /// drive error flags is set.
        /// </summary>
        private bool Polling(ref ComStep comStep)
        {
            if (comStep == null)
            {
                return false;
            }
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var result = Com.SendCommandForGetMotorError(comStep);
            if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode == 0)
            {
                result = false;
            }
            if (comStep.ResultIsUsed == true
                || comStep.ResultIsNotServoReady == true
                || comStep.ResultIsExternalServoOn == true
                || comStep.ResultIsRS485Error == true
                || comStep.ResultIsCommandError == true
                || comStep.ResultIsModeError == true
            )
            {
                result = false;
            }
            return result;
        }
    }
}
