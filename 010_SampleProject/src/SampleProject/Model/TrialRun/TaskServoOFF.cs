/*
 * Turns the servo off as a task of the trial-run state machine; it may be entered from any status
 * and takes no parameters. PreProccess arms the task. The next Proccess call sends one SERVO_OFF
 * command and returns ServoOFF or Error, and further calls return ServoOFF without contacting the
 * drive. PostProccess sends SERVO_OFF again on leaving and reports Stop.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// サーボ停止ステータスClass
    /// </summary>
    public class TaskServoOFF : MotorTaskBase
    {
        /// <summary>
        /// サーボ状態型
        /// </summary>
        private enum ServoStates
        {
            /// <summary> サーボOFF </summary>
            ServoOFF = 0,
            /// <summary> サーボON </summary>
            ServoON = 1,
            /// <summary> サーボOFF待ち </summary>
            WaitServoOFF = 2
        }

        /// <summary>
        /// The state starts at ServoOFF, the enum's zero value, so Proccess sends nothing unless
        /// PreProccess has first set WaitServoOFF.
        /// </summary>
        private ServoStates servoState;

        /// <summary>
        /// サーボ停止ステータスClass
        /// </summary>
        /// <param name="com"></param>
        public TaskServoOFF(ICom com)
            : base(com)
        {
        }

        /// <summary>
        /// サーボ停止ステータスパラメータセット
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {
            //特にパラメータはなし。
        }

        /// <summary>
        ///　状態遷移の可否を判定
        /// 許可：常にあり
        /// </summary>
        public override bool CanTransit(MotorStatus status)
        {
            return true;
        }

        /// <summary>
        /// サーボ停止ステータス状態をサーボONに戻す
        /// </summary>
        /// <param name="comStep"></param>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            // The send result is not checked here, and leaving this task reports Stop either way.
            comStep.Mode = ComStepMode.SERVO_OFF;
            this.Com.SendCommandForGetMotorError(comStep);
            servoState = ServoStates.ServoON;
            return MotorStatus.Stop;
        }
        /// <summary>
        /// サーボ停止ステータス状態をサーボOFF待ちに設定
        /// </summary>
        /// <param name="comStep"></param>
        public override void PreProccess(ref ComStep comStep)
        {
            this.servoState = ServoStates.WaitServoOFF;
        }
        /// <summary>
        /// サーボ停止ステータス制御内容
        /// </summary>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            if (this.servoState == ServoStates.WaitServoOFF)
            {
                if (comStep == null)
                {
                    return MotorStatus.Error;
                }
                comStep.Mode = ComStepMode.SERVO_OFF;
                bool sucess = this.Com.SendCommandForGetMotorError(comStep);
                // The position is reset to 0 after the command, whether or not the command
                // succeeded.
                comStep.CurrentPosition = 0;
                // The state is set before the result is checked, so a failed send is not retried
                // on the next call.
                servoState = ServoStates.ServoOFF;  //サーボOFF
                if (!sucess)
                {
                    return MotorStatus.Error;
                }
                else
                {
                    return MotorStatus.ServoOFF;
                }
            }
            else //サーボOFFの状態
            {
                return MotorStatus.ServoOFF;
            }
        }
    }
}
