/*
 * Coordinates two amplifiers by wrapping each IComm in a TestRunA5CiA controller and issuing
 * relative moves. MoveSync and MoveSyncSp start both moves before they wait, so the axes travel
 * together. MoveToOneByOne moves the axes one after the other, and the warm-up methods repeat
 * paired moves back and forth. Every wait polls MoveDone with no time limit, so a move that never
 * finishes blocks the calling thread.
 */
using System.Threading;

namespace Minas6Tools.Drivers
{
    public static class MultiAxisHelper
    {
        /// <summary>
        /// 相対移動を同期制御する（S字プロファイル対応）
        /// </summary>
        /// <param name="axis1">I軸（本体）</param>
        /// <param name="axis2">I軸（ロボット）</param>
        /// <param name="delta">移動量「パルス」</param>
        /// <param name="velocity">速度「パルス/秒」</param>
        /// <param name="accel">加速度「パルス/秒^2」</param>
        public static void MoveSync(IComm axis1, IComm axis2, int delta, int velocity, int accel)
        {
            ITestRun ctrl1 = new TestRunA5CiA(axis1);
            ITestRun ctrl2 = new TestRunA5CiA(axis2);

            // The signed delta is passed to Move; WarmUp passes -delta through this
            // path.
            ctrl1.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            ctrl2.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            // The second axis is commanded right after the first, without waiting, and both use
            // the same value for acceleration and deceleration.
            ctrl1.Move(delta);
            ctrl2.Move(delta);

            // 移動完了を待つ
            while (true)
            {
                // Polls every 10 ms until both axes report done; there is no timeout.
                if (ctrl1.MoveDone() && ctrl2.MoveDone())
                {
                    break;
                }
                Thread.Sleep(10);
            }

        }
        /// <summary>
        /// 相対移動を同期制御する（S字を使わないSIN2試験のみ）
        /// </summary>
        /// <param name="axis1">I軸（本体）</param>
        /// <param name="axis2">I軸（ロボット）</param>
        /// <param name="delta">移動量「パルス」</param>
        /// <param name="velocity">速度「パルス/秒」</param>
        /// <param name="accel">加速度「パルス/秒^2」</param>
        public static void MoveSyncSp(IComm axis1, IComm axis2, int delta, int velocity, int accel)
        {
            // Makes the same calls as MoveSync, with the same wait.
            ITestRun ctrl1 = new TestRunA5CiA(axis1);
            ITestRun ctrl2 = new TestRunA5CiA(axis2);

            ctrl1.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            ctrl2.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            ctrl1.Move(delta);
            ctrl2.Move(delta);

            // 移動完了を待つ
            while (true)
            {
                if (ctrl1.MoveDone() && ctrl2.MoveDone())
                {
                    break;
                }
                Thread.Sleep(10);
            }

        }

        public static void MoveToOneByOne(IComm axis1, IComm axis2, int pos1, int pos2, int velocity, int accel)
        {
            ITestRun ctrl1 = new TestRunA5CiA(axis1);
            ITestRun ctrl2 = new TestRunA5CiA(axis2);

            // Axis 2 is switched off before axis 1 moves and switched on only after axis 1 is
            // done; axis 1 stays on afterwards.
            ctrl2.ServoOff();
            ctrl1.ServoOn();
            // The absolute target becomes a relative delta, and a null position counts as 0; e.g.
            // target 5000 from position 1200 gives 3800, and from null gives 5000.
            var posDeta = pos1 - ctrl1.Position.GetValueOrDefault();
            ctrl1.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            ctrl1.Move(posDeta);

            // 移動完了を待つ
            while (true)
            {
                if (ctrl1.MoveDone())
                {
                    break;
                }
                Thread.Sleep(100);
            }

            ctrl2.ServoOn();
            posDeta = pos2 - ctrl2.Position.GetValueOrDefault();
            ctrl2.SetMoveParams((uint)velocity, (uint)accel, (uint)accel, PositioningOption.Relative);
            ctrl2.Move(posDeta);

            while (true)
            {
                if (ctrl2.MoveDone())
                {
                    break;
                }
                Thread.Sleep(100);
            }
        }

        public static void WarmUp(IComm axis1, IComm axis2, int delta, int velocity, int accel, int count)
        {

            // Each cycle moves by -delta and then +delta, ending where it began; count 3 means six
            // moves, and a count of 0 or less moves nothing.
            for (int i = 0; i < count; i++)
            {
                // プラス
                MultiAxisHelper.MoveSync(axis1, axis2, -delta, velocity, accel);
                // マイナス
                MultiAxisHelper.MoveSync(axis1, axis2, delta, velocity, accel);
            }
        }
        public static void WarmUpSp(IComm axis1, IComm axis2, int delta, int velocity, int accel, int count)
        {

            // The same back-and-forth cycle as WarmUp, using MoveSyncSp.
            for (int i = 0; i < count; i++)
            {
                // プラス
                MultiAxisHelper.MoveSyncSp(axis1, axis2, -delta, velocity, accel);
                // マイナス
                MultiAxisHelper.MoveSyncSp(axis1, axis2, delta, velocity, accel);
            }
        }
    }
}
