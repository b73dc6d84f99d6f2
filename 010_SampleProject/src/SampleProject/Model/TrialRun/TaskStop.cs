/*
 * Keeps the motor stopped with the servo on, sending SERVO_ON on every Proccess call. It returns
 * Stop, or Error if the send fails or the drive flags a condition. The task takes no parameters,
 * does nothing on entry, and PostProccess reports Stop.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// 停止動作モードClass
    /// </summary>
    public class TaskStop : MotorTaskBase
    {
        /// <summary>
        /// 停止動作モードClass
        /// </summary>
        /// <param name="com"></param>
        public TaskStop(ICom com)
            : base(com)
        {
        }

        /// <summary>
        /// 状態遷移の可否を判定
        /// 不許可：原点復帰/Zフェーズ検出 既に作動中、Z相検出 既に作動中
        /// 許可：上記以外
        /// </summary>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            // The transition is refused while Z-phase work is active, meaning ServoOnZphase or
            // RunZphase. Every other status, including Error, may move to this task.
            switch (activeStatus)
            {
                case MotorStatus.ServoOnZphase:
                case MotorStatus.RunZphase:
                    return false;
                default:
                    return true;
            }
        }

        /// <summary>
        /// 停止動作モード状態を準備に戻す
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            return MotorStatus.Stop;
        }
        
        /// <summary>
        /// 停止動作モード状態設定
        /// </summary>
        /// <param name="comStep"></param>
        public override void PreProccess(ref ComStep comStep)
        {

        }

        /// <summary>
        /// 停止動作モード制御内容
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // The SERVO_ON command is resent on every call, so each cycle also refreshes the
            // drive's condition flags in comStep.
            comStep.Mode = ComStepMode.SERVO_ON;
            bool sucess = this.Com.SendCommandForGetMotorError(comStep);
            if (!sucess)
            {
                return MotorStatus.Error;
            }
            // sucess is already true here. The flags are examined only when the drive returned a
            // non-zero error code, so a zero code means Stop.
            if (sucess && comStep.ErrorResultCode > 0)
            {
                if (comStep.ResultIsUsed ||
                    comStep.ResultIsNotServoReady ||
                    comStep.ResultIsExternalServoOn ||
                    comStep.ResultIsRS485Error ||
                    comStep.ResultIsCommandError ||
                    comStep.ResultIsModeError)
                {
                    return MotorStatus.Error;
                }
            }
            return MotorStatus.Stop;
        }

        /// <summary>
        /// 停止動作モードパラメータセット
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {

        }
    }
}
