/*
 * Runs a Z-phase move as one task of the trial-run motor state machine, driven through the ICom
 * held by the base class. SetStatus must first supply a TaskParameterRunZphase with speed and
 * acceleration time, and the task accepts a transition only from ServoOnZphase. The first Proccess
 * call sends a Z_PHASE command, and later calls poll the drive until the motor stops. Proccess
 * returns RunZphase while the move runs, ServoOnZphase when it ends cleanly, and Error otherwise.
 * PreProccess and PostProccess both reset the internal state to Prepare, so each entry starts with
 * a fresh command.
 */
using System;
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// Zフェーズ動作モードClass
    /// </summary>
    public class TaskRunZphase : MotorTaskBase
    {
        /// <summary>
        /// Zフェーズ動作モードパラメータ
        /// </summary>
        public class TaskParameterRunZphase : TaskParameterBase
        {
            /// <summary> Zフェーズ動作モードパラメータ </summary>
            public TaskParameterRunZphase(short speed, short speedTime)
            {
                this.Speed = speed;
                this.SpeedTime = speedTime;
            }
            /// <summary> 速度 </summary>
            public Int16 Speed { get; set; }
            /// <summary> 加減速時間 </summary>
            public Int16 SpeedTime { get; set; }
        }

        /// <summary>
        /// This stays null until SetStatus receives a TaskParameterRunZphase. The Prepare step
        /// reads Speed and SpeedTime from it.
        /// </summary>
        private TaskParameterRunZphase paramRunZphase = null;

        /// <summary>
        /// Zフェーズ動作モード状態
        /// </summary>
        private enum RunZphaseStates
        {
            /// <summary> 準備 </summary>
            Prepare = 0,
            /// <summary> Zフェーズ移動 </summary>
            Moving = 1,
        }

        /// <summary>
        /// ErrorCode getter
        /// </summary>
        public byte ErrorCode { get; private set; }

        /// <summary>
        /// Zフェーズ動作モード状態
        /// </summary>
        private RunZphaseStates state;

        /// <summary>
        /// Zフェーズ動作モードClass
        /// </summary>
        /// <param name="com"></param>
        public TaskRunZphase(ICom com)
            : base(com)
        {
            this.state = RunZphaseStates.Prepare;
        }
        /// <summary>
        /// Zフェーズ動作モードパラメータセット
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            // Any other parameter type is ignored, and the previously stored parameters, possibly
            // null, stay in use.
            if (!(parameter is TaskParameterRunZphase)) { return; }
            TaskParameterRunZphase param = parameter as TaskParameterRunZphase;
            this.paramRunZphase = param;
        }
        /// <summary>
        /// 状態遷移の可否を判定
        /// 許可:サーボON制御Zフェーズのイベント
        /// 不許可:サーボON制御Zフェーズのイベント以外
        /// </summary>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            if (activeStatus == MotorStatus.ServoOnZphase) { return true; }
            return false;
        }
        /// <summary>
        /// Zフェーズ動作モード状態を準備に戻す
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // The reset makes the next entry into this task send a new Z_PHASE command instead of
            // polling.
            state = RunZphaseStates.Prepare;
            return MotorStatus.ServoOnZphase;
        }
        /// <summary>
        /// Zフェーズ動作モード状態設定
        /// </summary>
        /// <param name="comStep"></param>
        public override void PreProccess(ref ComStep comStep)
        {
            state = RunZphaseStates.Prepare;
        }
        /// <summary>
        /// Zフェーズ動作モード制御内容
        /// 準備：Zフェーズ移動の指令を出力する。
        /// Zフェーズ移動中：エラーを確認し、移動完了でサーボON制御Zフェーズへ戻す。
        /// </summary>
        /// <param name="comStep"></param>
        /// <returns></returns>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // RunZphase is returned while the move is still in progress, so the caller keeps
            // calling Proccess.
            MotorStatus result = MotorStatus.RunZphase;
            switch (this.state)
            {
                case RunZphaseStates.Prepare:
                    {
                        if (comStep == null)
                        {
                            return MotorStatus.Error;
                        }

                        // The move value is zeroed for the Z_PHASE command; only speed and
                        // acceleration time come from the parameters.
                        comStep.MoveValue = 0;
                        comStep.JogSpeed = paramRunZphase.Speed;
                        comStep.SpeedTime = paramRunZphase.SpeedTime;
                        comStep.Mode = ComStepMode.Z_PHASE;
                        if (Com.SendCommandForGetMotorError(comStep))
                        {
                            result = MotorStatus.RunZphase;
                        }
                        else
                        {
                            result = MotorStatus.Error;
                        }
                        // ErrorCode mirrors the drive's error code after each exchange, so callers
                        // can read it after an Error result.
                        ErrorCode = comStep.ErrorResultCode;
                        // The state advances even when the send fails, so the following call polls
                        // rather than resending.
                        state = RunZphaseStates.Moving;
                    }
                    break;
                case RunZphaseStates.Moving:
                    {
                        if (comStep == null)
                        {
                            return MotorStatus.Error;
                        }
                        // Polling uses GET_ERROR_CODE. The send's return value is not used; the
                        // outcome is read from the comStep fields below.
                        comStep.Mode = ComStepMode.GET_ERROR_CODE;
                        this.Com.SendCommandForGetMotorError(comStep);
                        ErrorCode = comStep.ErrorResultCode;
                        // A non-success command result counts as an error only when the drive
                        // reported no error code.
                        if (comStep.Result != Drivers.WELVAREX7.CommandResult.Success && comStep.ErrorResultCode == 0)
                        {
                            result = MotorStatus.Error;
                        }
                        // Any one of these six drive conditions fails the move, whatever the
                        // command result.
                        if (comStep.ResultIsUsed || comStep.ResultIsNotServoReady || comStep.ResultIsExternalServoOn || comStep.ResultIsRS485Error || comStep.ResultIsCommandError || comStep.ResultIsModeError)
                        {
                            result = MotorStatus.Error;
                        }
                        // This check comes last so a stopped motor reports ServoOnZphase only when
                        // no error was detected above; an Error result is kept.
                        if (result != MotorStatus.Error && comStep.ResultIsMoving == false)
                        {
                            result = MotorStatus.ServoOnZphase;
                        }
                    }
                    break;
            }
            return result;
        }
    }
}
