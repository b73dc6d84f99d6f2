/*
 * Holds the servo on for Z-phase work by sending ORIGIN_SEARCH on every Proccess call. It returns
 * ServoOnZphase while all is well and Error otherwise. The task is entered from ServoOFF or
 * RunZphase, takes no parameters and does nothing on entry, and PostProccess only reports
 * ServoOnZphase.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.WELVAREX7.A6Command;
using SampleProject.Drivers.PANATERM7.A6Command;
using static SampleProject.Drivers.WELVAREX7.Enums;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// サーボON制御ZフェーズClass
    /// </summary>
    public class TaskServoOnZphase : MotorTaskBase
    {
        /// <summary>
        /// サーボON制御Zフェーズ
        /// </summary>
        /// <param name="com"></param>
        public TaskServoOnZphase(ICom com)
            : base(com)
        {
        }

        /// <summary>
        /// 状態遷移の可否を判定
        /// 許可：サーボ停止ステータス、Zフェーズ動作モード移動中のイベント
        /// 不許可：サーボ停止ステータス、Zフェーズ動作モード移動中のイベント以外
        /// ※サーボON制御Zフェーズはサーボ停止ステータスのようにオーバーライド内を実装を実施しない
        /// </summary>
        public override bool CanTransit(MotorStatus activeStatus)
        {
            if (activeStatus == MotorStatus.ServoOFF || activeStatus == MotorStatus.RunZphase) { return true; }
            return false;
        }

        /// <summary>
        /// サーボON制御ZフェーズのPostProccessメソッド
        /// ※サーボON制御Zフェーズは特に動作の必要がないため実装しない動作を記載
        /// </summary>
        public override MotorStatus PostProccess(ref ComStep comStep)
        {
            return MotorStatus.ServoOnZphase;
        }
        /// <summary>
        /// サーボON制御ZフェーズのPreproccessメソッド
        /// ※サーボON制御Zフェーズは特に動作の必要がないため実装しない動作を記載
        /// </summary>
        public override void PreProccess(ref ComStep comStep)
        {

        }
        /// <summary>
        /// サーボON制御Zフェーズの動作モード制御内容
        /// 原点復帰動作モードを呼び出すことでサーボON、Zフェーズ検出を実施する
        /// </summary>
        public override MotorStatus Proccess(ref ComStep comStep)
        {
            // A null comStep yields Error before any command is built.
            if (comStep == null)
            {
                return MotorStatus.Error;
            }
            comStep.Mode = ComStepMode.ORIGIN_SEARCH;
            bool result = Com.SendCommandForGetMotorError(comStep);
            if (!result)
            {
                return MotorStatus.Error;
            }
            // result is already true here, so the drive's error code alone decides whether the six
            // condition flags are examined. A zero code returns ServoOnZphase without checking
            // them.
            if (result && comStep.ErrorResultCode > 0)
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
            return MotorStatus.ServoOnZphase;
        }

        /// <summary>
        /// サーボON制御Zフェーズパラメータセット
        /// </summary>
        /// <param name="parameter"></param>
        public override void SetStatus(TaskParameterBase parameter)
        {

        }
    }
}
