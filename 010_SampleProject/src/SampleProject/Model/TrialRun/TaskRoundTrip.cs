/*
 * Runs the motor back and forth between two end points a set number of times, stepped by repeated
 * Proccess calls. PreProccess fixes the window [moveMin, moveMax] from the current position and
 * sets remain to two legs per round trip. Each leg is a one-shot move (Prepare), polled until the
 * drive stops (Move). Move then flips the direction, counts down remain and starts a
 * stopwatch-timed dwell (Wait) before the next leg. Pause, Resume and Stop only change the state
 * for the next Proccess, and Resume can change the speed, travel and dwell. Proccess forces an
 * emergency stop whenever the position leaves param.Min to param.Max.
 */
#region

using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7;
using System.Diagnostics;
using System;
using SampleProject.Model.Logs;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Types.Enums;

#endregion

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// 往復動作クラス
    /// </summary>
    public class TaskRoundTrip : MotorTaskBase
    {
        /// <summary>
        /// 往復作業パラメータ
        /// </summary>
        private TaskParameterRoundTrip param;

        /// <summary>
        /// 最大動作位置
        /// </summary>
        private int moveMax;

        /// <summary>
        /// 最小動作位置
        /// </summary>
        private int moveMin;

        /// <summary>
        /// 待機中に一時停止したか
        /// </summary>
        private bool isPauseAtWaiting;

        /// <summary>
        /// 動く方向
        /// </summary>
        private MotorRotateDirection direction;

        /// <summary>
        /// 残り回数
        /// </summary>
        private int remain;

        /// <summary>
        /// ストップウォッチ
        /// </summary>
        private Stopwatch stopwatch;

        /// <summary>
        /// 状態
        /// </summary>
        private STEPStatus state;

        /// <summary>
        /// 往復作業パラメータクラス
        /// </summary>
        public class TaskParameterRoundTrip : TaskParameterBase
        {
            #region Constructor

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="min">最小値</param>
            /// <param name="max">最大値</param>
            /// <param name="speed">ジョグ速度</param>
            /// <param name="accel">加減速時間</param>
            /// <param name="position">移動量</param>
            /// <param name="direction">方向</param>
            /// <param name="dwellTime">停止時間</param>
            /// <param name="count">回数</param>
            public TaskParameterRoundTrip(
                int min,
                int max,
                short speed,
                short accel,
                int position,
                MotorRotateDirection direction,
                int dwellTime,
                int count)
            {
                // Values are stored as given. MoveValue is the length of one leg and Count is the
                // number of round trips, each round trip being two legs.
                Min = min;
                Max = max;
                Speed = speed;
                Accel = accel;
                MoveValue = position;
                Direction = direction;
                DwellTime = dwellTime;
                Count = count;
            }

            #endregion

            #region Property categories

            /// <summary>最小値</summary>
            public int Min { get; set; }

            /// <summary>最大値</summary>
            public int Max { get; set; }

            /// <summary>ジョグ速度</summary>
            public short Speed { get; set; }

            /// <summary>加減速時間</summary>
            public short Accel { get; set; }
            /// <summary>移動量</summary>
            public int MoveValue { get; set; }

            /// <summary>方向</summary>
            public MotorRotateDirection Direction { get; set; }

            /// <summary>停止時間</summary>
            public int DwellTime { get; set; }

            /// <summary>回数</summary>
            public int Count { get; set; }

            #endregion
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com">通信オブジェクト</param>
        public TaskRoundTrip(ICom com)
            : base(com)
        {
            // The stopwatch times the dwell between legs; Move restarts it at the end of each leg.
            this.stopwatch = new Stopwatch();
        }

        /// <summary>
        /// 状態
        /// </summary>
        public override STEPStatus SubState => state;

        /// <summary>
        /// 状態をセットする
        /// </summary>
        /// <param name="parameter">パラメータ</param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // Anything other than a TaskParameterRoundTrip, including null, is logged and rejected
            // with an exception, so param is never replaced by null here.
            var newParam = parameter as TaskParameterRoundTrip;
            if (newParam == null)
            {
                P7Log.Print(P7LogTypes.Exception, "あり得ない使われ方 parameter is null");
                throw new Exception("あり得ない使われ方");
            }
            param = newParam;
        }

        /// <summary>
        /// 状態遷移可能か
        /// </summary>
        /// <param name="activeStatus">モータの状態</param>
        /// <returns>遷移可否</returns>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            // Round trips start only from Stop.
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
        public override MotorStatus Stop()
        {
            // Only sets ExecStop; the emergency stop is sent on the next Proccess. When remain is
            // already 0, Proccess returns Stop before reaching the switch.
            state = STEPStatus.ExecStop;

            return MotorStatus.RoundTrip;
        }

        /// <summary>
        /// 一時停止
        /// </summary>
        public override void Pause()
        {
            // Records whether the pause came during the dwell, when the direction has already been
            // flipped for the next leg; Resume uses this to decide which end of the window to
            // keep.
            isPauseAtWaiting = state == STEPStatus.Waiting;
            state = STEPStatus.ExecPause;
        }

        /// <summary>
        /// 再開
        /// </summary>
        public override ResumeResult Resume(short stepSpeed, short stepSpeedTime, int movement, int waitTime)
        {
            // Only a settled pause can be resumed; otherwise InvalidOperation is returned and
            // nothing changes.
            if (state != STEPStatus.Pause)
            {
                return ResumeResult.InvalidOperation;
            }
            // The new speed, time constant, leg length and dwell replace the old values in param
            // and apply to every later leg.
            param.Speed = stepSpeed;
            param.Accel = stepSpeedTime;
            param.MoveValue = movement;
            param.DwellTime = waitTime;

            //movementだけの移動で、最大・最小値を超えるならだめ
            if ((isPauseAtWaiting ? direction == MotorRotateDirection.Plus : direction == MotorRotateDirection.Minus))
            {
                // The end the motor is at, or is heading to, stays fixed and the far end is
                // rebuilt. Here that end is moveMin, either during a dwell before a Plus leg or
                // partway through a Minus leg. So moveMin 100 and movement 500 give moveMax 600,
                // which is rejected if param.Max is 550.
                moveMax = moveMin + movement;
                if (moveMax > param.Max)
                {
                    return ResumeResult.ErrorStepMovementMax;
                }
            }
            else
            {
                // Otherwise moveMax stays fixed and the low end moves: moveMax 600 and movement
                // 500 give moveMin 100, which is rejected if param.Min is 150.
                moveMin = moveMax - movement;
                if (moveMin < param.Min)
                {
                    return ResumeResult.ErrorStepMovementMin;
                }
            }

            // On the next Proccess, Resuming sends the move that finishes or restarts the
            // interrupted leg.
            state = STEPStatus.Resuming;
            return ResumeResult.Success;
        }

        /// <summary>
        /// プロセス後処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // No state is reset here; PreProccess sets everything for the next run.
            return MotorStatus.Stop;
        }

        /// <summary>
        /// プロセス前処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        public override void PreProccess(ref ComStep comStep)
        {
            // The window is built from where the motor stands now: with the motor at 1000 and
            // MoveValue 200, Minus gives 800 to 1000 and Plus gives 1000 to 1200.
            direction = param.Direction;

            if (direction == MotorRotateDirection.Minus)
            {
                moveMin = comStep.CurrentPosition - param.MoveValue;
                moveMax = comStep.CurrentPosition;
            }
            else
            {
                moveMin = comStep.CurrentPosition;
                moveMax = comStep.CurrentPosition + param.MoveValue;
            }

            // Each round trip is two legs, so Count 3 gives 6 legs; Move and Resuming count them
            // down.
            remain = param.Count * 2;
            state = STEPStatus.Prepare;
        }

        /// <summary>
        /// プロセス
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            bool result = true;

            // All legs are done, so Stop is returned at once, before any command or range check.
            if (remain == 0)
            {
                return MotorStatus.Stop;
            }

            switch (state)
            {
                case STEPStatus.Moving:
                    result = Move(comStep);
                    break;

                case STEPStatus.Waiting:
                    result = Wait(comStep);
                    break;
                case STEPStatus.Prepare:
                    result = Prepare(comStep);
                    break;
                case STEPStatus.ExecPause:
                    result = ExecPause(comStep);
                    break;
                case STEPStatus.Resuming:
                    result = Resuming(comStep);
                    break;
                case STEPStatus.Pausing:
                    result = Pausing(comStep);
                    break;
                // Pause and any state not listed share the polling branch; the order of case
                // labels does not matter in a C# switch.
                case STEPStatus.Pause:
                default:
                    result = Pause(comStep);
                    break;
                case STEPStatus.ExecStop:
                    result = ExecStop(comStep);
                    break;
                case STEPStatus.Stopping:
                    result = Stopping(ref comStep);
                    // Stopping ends the run once the drive reports no motion: Stop if the SERVO_ON
                    // send succeeded, Error if not.
                    if (comStep.ResultIsMoving == false)
                    {
                        return result ? MotorStatus.Stop : MotorStatus.Error;
                    }

                    break;
            }

            //強制Stop
            if (comStep.CurrentPosition < param.Min || param.Max < comStep.CurrentPosition)
            {
                // Outside param.Min to param.Max, an emergency stop is sent at once and the run
                // ends with Stop, or Error if the send failed; the state is left at Stopping.
                result = ExecStop(comStep); 
                return result ? MotorStatus.Stop : MotorStatus.Error;
            }
            return result ? MotorStatus.RoundTrip : MotorStatus.Error;
        }

        /// <summary>
        /// 設定
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        private bool Prepare(ComStep comStep)
        {
            // Minus sends MINUS_1_SHOT and other directions send PLUS_1_SHOT, for one full leg of
            // param.MoveValue.
            comStep.Mode = direction == MotorRotateDirection.Minus
                                ? ComStepMode.MINUS_1_SHOT
                                : ComStepMode.PLUS_1_SHOT;
            comStep.MoveValue = param.MoveValue;
            comStep.JogSpeed = param.Speed;
            comStep.SpeedTime = param.Accel;

            var result = Com.SendCommandForGetMotorError(comStep);
            var isSuccess = comStep.ErrorResultCode;
            // Moves to Moving whether or not the send succeeded; a false result makes Proccess
            // return Error.
            state = STEPStatus.Moving;
            return result;
        }

        /// <summary>
        /// 停止（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool ExecStop(ComStep comStep)
        {
            // Sent once with zeroed move values; Stopping then repeats SERVO_ON.
            comStep.Mode = ComStepMode.EMERGENCY_STOP;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            state = STEPStatus.Stopping;

            return isSuccess;
        }

        /// <summary>
        /// 停止中（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Stopping(ref ComStep comStep)
        {
            // Repeated on each call while in Stopping, until Proccess sees ResultIsMoving false.
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            state = STEPStatus.Stopping;

            return isSuccess;
        }

        /// <summary>
        /// 振動（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Move(ComStep comStep)
        {
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            // The leg counts as finished only on a successful poll showing no motion. Then the
            // direction flips, one leg is used up and the dwell timer restarts for Wait.
            if (isSuccess && comStep.ResultIsMoving == false)
            {
                direction = direction == MotorRotateDirection.Minus
                                    ? MotorRotateDirection.Plus
                                    : MotorRotateDirection.Minus;

                // The guard keeps remain from going below 0.
                if (remain > 0)
                {
                    remain--;
                }
                stopwatch.Restart();
                state = STEPStatus.Waiting;
            }

            // A non-OK result counts as a failure only with ErrorResultCode 0; the six drive flags
            // below also mark a failure.
            if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode == 0)
            {
                isSuccess = false;
            }
            if (comStep.ResultIsUsed == true
            || comStep.ResultIsNotServoReady == true
            || comStep.ResultIsExternalServoOn == true
            || comStep.ResultIsRS485Error == true
            || comStep.ResultIsCommandError == true
            || comStep.ResultIsModeError == true
            )
            {
                isSuccess = false;
            }

            return isSuccess;
        }

        /// <summary>
        /// 待機
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Wait(ComStep comStep)
        {
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            // The dwell ends 100 ms early: with DwellTime 1000 the next leg is prepared once more
            // than 900 ms have passed. A DwellTime below 100 ends the dwell on the first poll.
            int targetTimer = param.DwellTime - 100; //指摘対応で減らした。
            if (stopwatch.ElapsedMilliseconds > targetTimer)
            {
                stopwatch.Stop();
                state = STEPStatus.Prepare;
            }
            if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode == 0)
            {
                isSuccess = false;
            }
            if (comStep.ResultIsUsed == true
            || comStep.ResultIsNotServoReady == true
            || comStep.ResultIsExternalServoOn == true
            || comStep.ResultIsRS485Error == true
            || comStep.ResultIsCommandError == true
            || comStep.ResultIsModeError == true
            )
            {
                isSuccess = false;
            }
            return isSuccess;
        }

        /// <summary>
        /// 一時停止中
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool ExecPause(ComStep comStep)
        {
            // Sends SERVO_ON once and stops the dwell timer, then hands over to Pausing to wait
            // for motion to end.
            comStep.Mode = ComStepMode.SERVO_ON;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            state = STEPStatus.Pausing;

            stopwatch.Stop();

            return true;
        }

        /// <summary>
        /// 一時停止中（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Pausing(ComStep comStep)
        {
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            // Moves to Pause once the drive reports no motion; only then does Resume accept a
            // call.
            if (comStep.ResultIsMoving == false)
            {
                state = STEPStatus.Pause;
            }
            return isSuccess;
        }

        /// <summary>
        /// 再開（自動）
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Resuming(ComStep comStep)
        {
            // Finishes the interrupted leg by moving from the current position to the end of the
            // window in the current direction. Heading Minus from 300 with moveMin 100 gives 200;
            // heading Plus from 450 with moveMax 600 gives 150.
            var current = comStep.CurrentPosition;

            int movement = direction == MotorRotateDirection.Minus
                        ? current - moveMin
                        : moveMax - current;

            // An overshoot past the end gives a negative distance, which is clamped to 0.
            MinusNumToZero(ref movement);
            comStep.MoveValue = movement;

            if (comStep.MoveValue != 0)
            {
                comStep.Mode = direction == MotorRotateDirection.Minus
                                ? ComStepMode.MINUS_1_SHOT
                                : ComStepMode.PLUS_1_SHOT;
            }
            else
            {
                // A distance of 0 means the leg is already complete. That leg is used up, and the
                // next leg starts in the opposite direction with the full move amount.
                if (direction == MotorRotateDirection.Minus)
                {
                    direction = MotorRotateDirection.Plus;
                }
                else
                {
                    direction = MotorRotateDirection.Minus;
                }

                if (remain > 0)
                {
                    remain--;
                }

                // If that was the last leg, only a status poll is sent and the state stays
                // Resuming; the next Proccess sees remain 0 and returns Stop.
                if (remain == 0)
                {
                    // 最後の往復で一時停止だったため、終了とする
                    comStep.Mode = ComStepMode.GET_ERROR_CODE;
                    comStep.MoveValue = 0;
                    comStep.JogSpeed = 0;
                    comStep.SpeedTime = 0;
                    return Com.SendCommandForGetMotorError(comStep);
                }

                comStep.MoveValue = param.MoveValue;
                comStep.Mode = direction == MotorRotateDirection.Minus
                                    ? ComStepMode.MINUS_1_SHOT
                                    : ComStepMode.PLUS_1_SHOT;
            }

            // Both branches use the speed and time constant that Resume may have updated.
            comStep.JogSpeed = param.Speed;
            comStep.SpeedTime = param.Accel;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            state = STEPStatus.Moving;
            return isSuccess;
        }

        /// <summary>
        /// 一時停止
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns></returns>
        private bool Pause(ComStep comStep)
        {
            // While paused the task only polls, with the same failure checks as Move, and stays in
            // Pause until Resume or Stop changes the state.
            comStep.Mode = ComStepMode.GET_ERROR_CODE;
            comStep.MoveValue = 0;
            comStep.JogSpeed = 0;
            comStep.SpeedTime = 0;
            var isSuccess = Com.SendCommandForGetMotorError(comStep);

            if (comStep.Result != CommandResult.OK && comStep.ErrorResultCode == 0)
            {
                isSuccess = false;
            }
            if (comStep.ResultIsUsed == true
                || comStep.ResultIsNotServoReady == true
                || comStep.ResultIsExternalServoOn == true
                || comStep.ResultIsRS485Error == true
                || comStep.ResultIsCommandError == true
                || comStep.ResultIsModeError == true
            )
            {
                isSuccess = false;
            }
            return isSuccess;
        }
    }
}
