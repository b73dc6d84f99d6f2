/*
 * Runs a jog move on the servo as a small state machine stepped by repeated Proccess calls.
 * PreProccess puts it in Prepare. The first Proccess copies the move amount, speed and time
 * constant from the parameter given to SetStatus into the shared ComStep and sends a one-shot
 * move; each later call in Moving polls the drive for errors. Stop switches to InStopping, after
 * which each Proccess sends SERVO_ON until the drive reports no motion and then returns Stop.
 * TaskParameterJog works out how far one shot may go, either up to a soft limit or up to
 * MotorMoveMax.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Types.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// ジョグ動作クラス
    /// </summary>
    public class TaskJog : MotorTaskBase
    {
        /// <summary>
        /// JOG状態
        /// </summary>
        private enum JogStates
        {
            /// <summary>
            /// 準備
            /// </summary>
            Prepare,

            /// <summary>
            /// 動作中
            /// </summary>
            Moving,

            /// <summary>
            /// 停止中
            /// </summary>
            InStopping,
        }

        /// <summary>
        /// ジョグ作業のパラメータ
        /// </summary>
        private TaskParameterJog paramJog;

        /// <summary>
        /// JOG動作の状態
        /// </summary>
        private JogStates state;

        /// <summary>
        /// ジョグ作業のパラメータ
        /// </summary>
        public class TaskParameterJog : TaskParameterBase
        {
            /// <summary>モータの可動域最大</summary>
            public static readonly int MotorMoveMax = 1073741823;

            #region Constructor

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="direction">方向</param>
            /// <param name="jogSpeed">JOG速度</param>
            /// <param name="speedTime">加減速時定数</param>
            public TaskParameterJog(MotorRotateDirection direction, short jogSpeed, short speedTime, int currentPosition, bool isLimitMoving, int movementMax=0, int movementMin=0)
            {

                Direction = direction;
                // With limits on, the move amount is the distance from the current position to the
                // limit on the side being moved toward, floored at 0. Moving Minus from 500 with
                // movementMin 100 gives 400; moving Plus from 500 with movementMax 300 gives -200,
                // which is stored as 0.
                if (isLimitMoving)
                {
                    switch (direction)
                    {
                        case MotorRotateDirection.Minus:
                            MoveValue = currentPosition - movementMin;
                            if(MoveValue <= 0)
                            {
                                MoveValue = 0;
                            }
                            break;
                        case MotorRotateDirection.Plus:
                            MoveValue = movementMax - currentPosition;
                            if (MoveValue <= 0)
                            {
                                MoveValue = 0;
                            }
                            break;
                        // Any direction other than Minus or Plus gets a move amount of 0.
                        default:
                            MoveValue = 0;
                            break;
                    }
                }
                else
                {
                    //仕方ないからMotorMoveMaxを入れておく。
                    switch (direction)
                    {
                        // Without limits, either direction gets the largest move amount,
                        // MotorMoveMax, so the shot is bounded by that constant rather than by a
                        // position.
                        case MotorRotateDirection.Minus:
                            MoveValue = MotorMoveMax;
                            break;
                        case MotorRotateDirection.Plus:
                            MoveValue = MotorMoveMax;
                            break;
                        default:
                            MoveValue = 0;
                            break;
                    }

                }
                JogSpeed = jogSpeed;
                SpeedTime = speedTime;
            }

            #endregion

            #region Property categories

            /// <summary>方向</summary>
            public MotorRotateDirection Direction { get; set; }

            /// <summary>回転量</summary>
            public int MoveValue { get; set; }

            /// <summary>JOG速度</summary>
            public short JogSpeed { get; set; }

            /// <summary>加減速時定数</summary>
            public short SpeedTime { get; set; }

            #endregion
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com"></param>
        public TaskJog(ICom com) : base(com)
        {
        }

        /// <summary>
        /// ジョグ動作停止
        /// </summary>
        /// <returns>次の状態</returns>
        public override MotorStatus Stop()
        {
            // Only switches the state; the stop command itself goes out on the next Proccess call.
            // Returning Jog rather than Stop shows the task is still active, and Stop comes later
            // from Proccess once motion has ended.
            state = JogStates.InStopping;
            return MotorStatus.Jog;
        }

        /// <summary>
        /// セットステータス
        /// </summary>
        /// <param name="parameter">パラメータ</param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // Parameters of any other type are ignored and the previous paramJog stays in place.
            // Prepare reads paramJog without a null check, so a TaskParameterJog must be set
            // before the first run.
            if (!(parameter is TaskParameterJog))
            {
                return;
            }

            TaskParameterJog p = parameter as TaskParameterJog;
            paramJog = p;
        }

        /// <summary>
        /// 遷移できるかを判定
        /// </summary>
        /// <param name="activeStatus">モータの状態</param>
        /// <returns>遷移できるか</returns>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            // A jog can start only from the Stop status; every other status refuses the
            // transition.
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
        /// プロセス後処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // Resets to Prepare so the next run sends a fresh move command instead of carrying on
            // with polling or stopping.
            state = JogStates.Prepare;
            return MotorStatus.Stop;
        }

        /// <summary>
        /// プロセス前処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        public override void PreProccess(ref ComStep comStep)
        {
            state = JogStates.Prepare;
        }

        /// <summary>
        /// プロセス
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // result starts true and is cleared by any failure below; it maps to Jog when true and
            // Error when false.
            bool result = true;
            switch (state)
            {
                case JogStates.Moving:
                    // Moving only polls with GET_ERROR_CODE. Nothing here leaves Moving, so the
                    // state changes only when Stop() is called or PreProccess or PostProccess
                    // resets it.
                    comStep.Mode = ComStepMode.GET_ERROR_CODE;
                    Com.SendCommandForGetMotorError(comStep);
                    // A non-OK result counts as a failure only when no error code came back, that
                    // is when ErrorResultCode is 0; any of the six drive flags below also counts
                    // as a failure.
                    if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode==0)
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

                    break;
                case JogStates.Prepare:
                    //ジョグの命令
                    comStep.MoveValue = paramJog.MoveValue;
                    comStep.JogSpeed = paramJog.JogSpeed;
                    comStep.SpeedTime = paramJog.SpeedTime;
                    // Plus sends PLUS_1_SHOT; Minus and any other direction send MINUS_1_SHOT.
                    comStep.Mode = paramJog.Direction == MotorRotateDirection.Plus
                                        ? ComStepMode.PLUS_1_SHOT
                                        : ComStepMode.MINUS_1_SHOT;
                    // Here the send's own return value is the result, without the flag checks used
                    // when polling. The state moves to Moving even if the send failed, and the
                    // returned Error tells the caller.
                    result = Com.SendCommandForGetMotorError(comStep);
                    state = JogStates.Moving;
                    break;

                case JogStates.InStopping:
                    // Stopping sends SERVO_ON on each call and applies the same error checks as
                    // Moving.
                    comStep.Mode = ComStepMode.SERVO_ON;
                    Com.SendCommandForGetMotorError(comStep);
                    //位置決め停止できていないときに通信は出来ています
                    if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode==0)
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

                    // Once the drive reports no motion the jog is over: Stop if every check
                    // passed, Error otherwise. While it is still moving, the method falls through
                    // and returns Jog or Error.
                    if (comStep.ResultIsMoving == false)
                    {
                        return result ? MotorStatus.Stop : MotorStatus.Error;
                    }
                    break;
            }
            return result ? MotorStatus.Jog : MotorStatus.Error;
        }
    }
}
