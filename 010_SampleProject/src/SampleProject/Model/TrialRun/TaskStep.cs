/*
 * Runs a step positioning move, a relative move of a set amount in a given direction with pause,
 * resume and stop, as a task of the trial-run state machine. SetStatus stores a TaskParameterStep,
 * and the task may start only from Stop. Each Proccess call checks the position range and then
 * advances stateStep by one step. A move goes Prepare, Moving, ExecStop, Stopping and ends in Stop
 * once the motor halts. Pause() leads through ExecPause and Pausing to Pause, and Resume continues
 * through Resuming. Proccess returns Step while running, Stop at the end, and Error on a failed
 * exchange.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model.Logs;
using SampleProject.Types.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// ステップ位置決め動作モードClass
    /// </summary>
    public class TaskStep : MotorTaskBase
    {
        /// <summary>
        /// ステップ位置決め動作モードパラメータ
        /// </summary>
        public class TaskParameterStep : TaskParameterBase
        {
            /// <summary>
            /// ステップ位置決め動作モードパラメータ
            /// </summary>
            public TaskParameterStep(
                MotorRotateDirection direction,
                int movement,
                short jogSpeed,
                short speedTime,
                int movementMax,
                int movementMin)
            {
                Direction = direction;
                Movement = movement;
                JogSpeed = jogSpeed;
                SpeedTime = speedTime;
                MovementMax = movementMax;
                MovementMin = movementMin;
            }
            /// <summary> 回転方向 </summary>
            public MotorRotateDirection Direction { get; set; }
            /// <summary> 移動量 </summary>
            public int Movement { get; set; }
            /// <summary> 速度 </summary>
            public short JogSpeed { get; set; }
            /// <summary> 加減速時間 </summary>
            public short SpeedTime { get; set; }
            /// <summary> 移動範囲(正方向) </summary>
            public int MovementMax { get; set; }
            /// <summary> 移動範囲(逆方向) </summary>
            public int MovementMin { get; set; }

            /// <summary>
            /// ステップ動作可能位置判定
            /// </summary>
            /// <param name="comStep"></param>
            /// <returns></returns>
            public bool IsStepRotate(ref ComStep comStep)
            {
                // Only the limit on the side of travel is checked, and a position exactly at the
                // limit still passes. For example, with MovementMax 1000 and direction Plus,
                // position 1000 passes and 1001 fails.
                bool funcRes = true;
                if (Direction == MotorRotateDirection.Plus)
                {
                    if (comStep.CurrentPosition > MovementMax)
                    {
                        //最大移動値を超過している場合は移動させずにstopへ遷移
                        funcRes = false;
                    }
                }
                else
                {
                    if (comStep.CurrentPosition < MovementMin)
                    {
                        //最大移動値を超過している場合は移動させずにstopへ遷移
                        funcRes = false;
                    }
                }

                return funcRes;
            }
        }

        /// <summary>
        /// This is null until SetStatus is called. A parameter of another type also stores null,
        /// which makes Proccess return Error.
        /// </summary>
        private TaskParameterStep paramStep = null;
        /// <summary>
        /// The position captured when the move starts. Resume measures the remaining distance from
        /// it.
        /// </summary>
        private int startPosition = 0;
        /// <summary>
        /// Exposed through SubState so the caller can follow the move's progress.
        /// </summary>
        private STEPStatus stateStep = STEPStatus.Prepare;

        /// <summary> ステッププログレス ゲッター </summary>
        public override STEPStatus SubState => this.stateStep;

        /// <summary>
        /// ステップ位置決め動作モードClass
        /// </summary>
        /// <param name="com"></param>
        public TaskStep(ICom com) : base(com)
        {

        }

        /// <summary>
        /// 状態遷移の可否を判定
        /// 許可：サーボ停止ステータス
        /// 不許可：サーボ停止ステータス以外
        /// </summary>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            // A step move may start only from the stopped state.
            if (activeStatus == MotorStatus.Stop) { return true; }
            return false;
        }

        /// <summary>
        /// ステップ位置決め動作モード停止
        /// </summary>
        /// <returns></returns>
        public override MotorStatus Stop()
        {
            // This only requests the stop; the next Proccess call sends the emergency stop and
            // then waits in Stopping.
            this.stateStep = STEPStatus.ExecStop;
            return MotorStatus.Step;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態を準備に戻す
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // Resetting first means the next start begins at Prepare. With the state reset, this
            // call returns Stop.
            this.stateStep = STEPStatus.Prepare;
            if (this.paramStep == null)
            {
                return MotorStatus.Stop;
            }

            if (stateStep == STEPStatus.ExecStop)
            {
                return MotorStatus.Stop;
            }
            if (stateStep == STEPStatus.Prepare)
            {
                return MotorStatus.Stop;
            }
            if (stateStep == STEPStatus.Pause)
            {
                return MotorStatus.Stop;
            }
            if (stateStep == STEPStatus.Moving)
            {
                return MotorStatus.Stop;
            }
            P7Log.Print(P7LogTypes.Exception, string.Format("status is unknown s:{0}", stateStep));
            throw new System.InvalidOperationException(string.Format("status is unknown s:{0}", stateStep));
        }

        /// <summary>
        /// ステップ位置決め動作モード状態設定
        /// </summary>
        /// <param name="comStep"></param>
        public override void PreProccess(ref ComStep comStep)
        {

        }

        /// <summary>
        /// ステップ位置決め動作モード制御内容
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // Without parameters the task cannot run and reports Error.
            if (this.paramStep == null)
            {
                return MotorStatus.Error;
            }
            // A range whose MovementMax is not greater than MovementMin, for example both 0,
            // cannot contain a move. An emergency stop is sent and Stop is returned at once,
            // without waiting for the motor to halt.
            if (paramStep.MovementMax <= paramStep.MovementMin)
            {
                ExecStop(ref comStep);
                return MotorStatus.Stop;
            }
            // The range check runs every cycle except Stopping, so going out of range during a
            // move forces an emergency stop and then waits in Stopping for the motor to halt.
            if (this.stateStep != STEPStatus.Stopping && !paramStep.IsStepRotate(ref comStep))
            {
                if (!ExecStop(ref comStep))
                {
                    return MotorStatus.Error;
                }
                // Step is returned so the caller keeps calling, and the wait for the halt happens
                // in the Stopping branch.
                return MotorStatus.Step;
            }
            bool funcRes = true;
            switch (this.stateStep)
            {
                case STEPStatus.Prepare:
                    {
                        funcRes = Prepare(ref comStep);
                    }
                    break;
                case STEPStatus.Moving:
                    {
                        funcRes = Running(ref comStep);
                    }
                    break;
                case STEPStatus.Pause:
                    {
                        funcRes = Pause(ref comStep);
                    }
                    break;
                case STEPStatus.Resuming:
                    {
                        funcRes = Resume(ref comStep);
                    }
                    break;
                case STEPStatus.ExecStop:
                    {
                        funcRes = ExecStop(ref comStep);
                    }
                    break;
                case STEPStatus.Stopping:
                    {
                        funcRes = Stopping(ref comStep);
                        // Only this branch can finish the task. Once the drive reports the motor
                        // stopped, a failed SERVO_ON exchange gives Error and a successful one
                        // gives Stop. While the motor still moves, the common result check below
                        // applies.
                        if (comStep.ResultIsMoving == false)
                        {
                            if (!funcRes)
                            {
                                return MotorStatus.Error;
                            }
                            return MotorStatus.Stop;
                        }
                    }
                    break;
                case STEPStatus.ExecPause:
                    {
                        funcRes = ExecPause(ref comStep);
                    }
                    break;
                case STEPStatus.Pausing:
                    {
                        funcRes = Pausing(ref comStep);
                    }
                    break;
            }
            // Every branch except the finished Stopping case maps a failed exchange to Error and
            // otherwise keeps the task in Step.
            if (!funcRes)
            {
                return MotorStatus.Error;
            }
            return MotorStatus.Step;
        }

        /// <summary>
        /// ステップ位置決め動作モードパラメータセット
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // The as cast leaves null for any other parameter type, replacing the earlier
            // parameters.
            this.paramStep = parameter as TaskParameterStep;
        }

        /// <summary>
        /// 移動状態をSTEPPauseにするメソッド
        /// </summary>
        public override void Pause()
        {
            // This only requests the pause; ExecPause runs on the next Proccess call.
            this.stateStep = STEPStatus.ExecPause;
        }

        /// <summary>
        /// 移動状態をSTEPResumeにするメソッド
        /// </summary>
        /// <param name="stepSpeed">再始動速度</param>
        /// <param name="stepSpeedTime">再始動加減速時間</param>
        /// <param name="movement">移動量</param>
        /// <param name="waitTime"></param>
        /// <returns>再移動ができればSuccessを返却し、条件未達の場合はエラー</returns>
        public override ResumeResult Resume(
            short stepSpeed,
            short stepSpeedTime,
            int movement,
            int waitTime)
        {
            // Resume is accepted only once the motor has reached Pause, not while ExecPause or
            // Pausing is still in progress.
            if (this.stateStep != STEPStatus.Pause)
            {
                return ResumeResult.InvalidOperation;
            }
            // Only speed and acceleration time change. Direction and total movement stay as stored
            // by SetStatus, and the remaining distance is computed when Resuming runs.
            this.paramStep.JogSpeed = stepSpeed;
            this.paramStep.SpeedTime = stepSpeedTime;
            this.stateStep = STEPStatus.Resuming;
            return ResumeResult.Success;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態準備
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Prepare(ref ComStep comStep)
        {
            if (this.paramStep == null)
            {
                return false;
            }
            // The start position is recorded before the command so that Resume can work out how
            // far is left.
            this.startPosition = comStep.CurrentPosition;
            // The state is set to Moving first and replaced by ExecStop when the position is
            // already past the limit on the travel side.
            this.stateStep = STEPStatus.Moving;

            if (this.paramStep.IsStepRotate(ref comStep))
            {
                this.RotateMotor(
                    ref comStep,
                    this.paramStep.Direction,
                    this.paramStep.Movement,
                    this.paramStep.JogSpeed,
                    this.paramStep.SpeedTime);
            }
            else
            {
                this.stateStep = STEPStatus.ExecStop;
            }
            // Once past the null check this returns true, because the step command's send result
            // does not affect the outcome of this call.
            return true;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態移動中
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Running(ref ComStep comStep)
        {
            bool funcRes = Poling(ref comStep);

            if (comStep != null &&
                comStep.ResultIsMoving == false)
            {
                // A finished step also goes through ExecStop, so a completed move ends with the
                // emergency-stop command and the Stopping wait.
                this.stateStep = STEPStatus.ExecStop;
            }
            return funcRes;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態一時停止
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool ExecPause(ref ComStep comStep)
        {
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            bool comRes = this.Com.SendCommandForGetMotorError(comStep);

            // Pausing follows whatever the send result. A failed send still returns false, which
            // Proccess turns into Error.
            this.stateStep = STEPStatus.Pausing;
            return comRes;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態一時停止待ち
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Pausing(ref ComStep comStep)
        {
            bool funcRes = Poling(ref comStep);

            // Pause is reached only after the drive reports the motor not moving.
            if (comStep != null && comStep.ResultIsMoving == false)
            {
                this.stateStep = STEPStatus.Pause;
            }
            return funcRes;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態一時停止
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Pause(ref ComStep comStep)
        {
            // While paused the drive is polled each cycle. The state stays Pause, and a failed
            // poll yields Error.
            bool funcRes = this.Poling(ref comStep);
            if (funcRes)
            {
                this.stateStep = STEPStatus.Pause;
            }
            return funcRes;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態再始動
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Resume(ref ComStep comStep)
        {
            // The remaining amount is the distance from the current position to the original
            // target. For Plus: start 1000, Movement 500 and current 1200 give 300. For Minus: the
            // target is 1000 - 500 = 500, so current 700 gives 200.
            int pulseSize = 0;
            if (this.paramStep.Direction == MotorRotateDirection.Plus)
            {
                pulseSize = startPosition + paramStep.Movement - comStep.CurrentPosition;
            }
            else
            {
                int moveValue = startPosition - paramStep.Movement;
                pulseSize = comStep.CurrentPosition - moveValue;
            }
            // An overshoot, for example Plus with current 1600 in the example above giving -100,
            // is clamped to 0, so the move value is never negative.
            this.MinusNumToZero(ref pulseSize);

            bool funcRes = RotateMotor(
                ref comStep,
                this.paramStep.Direction,
                pulseSize,
                this.paramStep.JogSpeed,
                this.paramStep.SpeedTime);
            // Back in Moving, polling again leads to ExecStop once the motor halts.
            this.stateStep = STEPStatus.Moving;

            return funcRes;
        }

		/// <summary>
		/// ステップ位置決め動作モード状態停止実行
		/// </summary>
		/// <param name="comStep"></param>
		/// <returns></returns>
		private bool ExecStop(ref ComStep comStep)
        {
            // EMERGENCY_STOP is sent with zero move values, and the state moves to Stopping
            // whether or not the send succeeds.
            comStep.Mode = ComStepMode.EMERGENCY_STOP;

            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            bool ret = this.Com.SendCommandForGetMotorError(comStep);

            this.stateStep = STEPStatus.Stopping;
            return ret;
        }

        /// <summary>
        /// ステップ位置決め動作モード状態停止中
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Stopping(ref ComStep comStep)
        {

            // SERVO_ON is sent every cycle while waiting for the halt. Proccess checks
            // ResultIsMoving afterwards to decide whether to leave Stopping.
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            bool ret = this.Com.SendCommandForGetMotorError(comStep);
            this.stateStep = STEPStatus.Stopping;
            return ret;
        }

        /// <summary>
        /// poling処理
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        private bool Poling(ref ComStep comStep)
        {
            // A null comStep counts as a failed poll.
            if (comStep == null)
            {
                return false;
            }
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            bool comRes = this.Com.SendCommandForGetMotorError(comStep);
			// A non-success result fails the poll only when the drive gave no error code.
			if (comStep.Result != Drivers.WELVAREX7.CommandResult.Success && comStep.ErrorResultCode == 0)
			{
				comRes = false;
			}
            // Any one of these drive conditions fails the poll, even when the exchange itself
            // succeeded.
            if (comStep.ResultIsUsed ||
                comStep.ResultIsNotServoReady ||
                comStep.ResultIsExternalServoOn ||
                comStep.ResultIsRS485Error ||
                comStep.ResultIsCommandError ||
                comStep.ResultIsModeError)
            {
                comRes = false;
            }
            return comRes;
        }

        /// <summary>
        /// RotateMotor
        /// </summary>
        /// <param name="comStep"></param>
        /// <param name="direction"></param>
        /// <param name="moveValue"></param>
        /// <param name="jogSpeed"></param>
        /// <param name="speedTime"></param>
        /// <returns></returns>
        private bool RotateMotor(
            ref ComStep comStep,
            MotorRotateDirection direction,
            int moveValue,
            short jogSpeed,
            short speedTime)
        {
			// moveValue is a magnitude; the direction is carried by the step mode chosen below.
			comStep.MoveValue = moveValue;
			comStep.JogSpeed = jogSpeed;
			comStep.SpeedTime = speedTime;

			// STEP制御モードを設定
			comStep.Mode = direction == MotorRotateDirection.Plus ?
									ComStepMode.PLUS_SIDE_STEP :
									ComStepMode.MINUS_SIDE_STEP;

			return this.Com.SendCommandForGetMotorError(comStep);
		}

        /// <summary>
        /// 引数が0未満の場合は0を設定する
        /// </summary>
        /// <param name="plusInt"></param>
		private void MinusNumToZero(ref int plusInt)
        {
            if (plusInt < 0)
            {
                plusInt = 0;
            }
        }
    }
}
