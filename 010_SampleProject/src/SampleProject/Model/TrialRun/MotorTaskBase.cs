using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;

namespace SampleProject.Model.TrialRun
{
    /// <summary>
    /// 活動状態を表すクラス
    /// </summary>
    public abstract class MotorTaskBase
    {
        /// <summary>
        /// 通信オブジェクト
        /// </summary>
        public ICom Com { get; set; }

        /// <summary>
        /// 活動中の状態
        /// </summary>
        public virtual STEPStatus SubState {get; set;}

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="com">通信オブジェクト</param>
        public MotorTaskBase(ICom com)
        {
            // Every command a task sends goes through this object.
            Com = com;
        }

        /// <summary>
        /// プロセス前処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        public abstract void PreProccess(ref ComStep comStep);

        /// <summary>
        /// プロセス
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public abstract MotorStatus Proccess(ref ComStep comStep);

        /// <summary>
        /// プロセス後処理
        /// </summary>
        /// <param name="comStep">共有コマンドオブジェクト</param>
        /// <returns>次の状態</returns>
        public abstract MotorStatus PostProccess(ref ComStep comStep);

        /// <summary>
        /// パラメータを設定
        /// </summary>
        /// <param name="parameter">パラメータ</param>
        public abstract void SetStatus(TaskParameterBase parameter);

        /// <summary>
        /// 状態遷移可能
        /// </summary>
        /// <param name="status">状態</param>
        /// <returns>遷移可否</returns>
        public abstract bool CanTransit(MotorStatus status);

        /// <summary>
        /// 一時停止 Taskに実装
        /// </summary>
        public virtual void Pause()
        {
        }

        /// <summary>
        /// 再開 Taskに実装
        /// </summary>
        public virtual ResumeResult Resume(short stepSpeed, short stepSpeedTime, int movement, int waitTime)
        {
            // By default resuming does nothing and reports success. Tasks that can pause override
            // this.
            return ResumeResult.Success;
        }

        public virtual MotorStatus Stop()
        {
            // By default stopping returns the task straight to Stop. Tasks that must wait for the
            // motor to halt override this.
            return MotorStatus.Stop;
        }

        /// <summary>
        /// 負の数を0にする変換
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        protected void MinusNumToZero(ref int num)
        {
            // Used so a leftover distance that has already been passed becomes no move at all,
            // instead of a move in the reverse direction.
            if(num<0)
            {
                num = 0;
            }
        }
    }
}
