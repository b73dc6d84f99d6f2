/*
 * For each non-null online amplifier being edited, forces every child motor's servo off and sends
 * the servo-off command, reporting whether all sends succeeded.
 */
namespace SampleProject.Model.TrialRun
{
    using System.Linq;
    using SampleProject.Model.Managers;

    /// <summary>
    /// 全アンプのサーボをまとめて操作する
    /// </summary>
    public static class ServoController
    {
        /// <summary>
        /// 編集中の全アンプのオンラインのモータに、サーボOFFを直接送る（試運転の状態機械は止める）。
        /// 通常のサーボOFFが失敗したときに使う。
        /// </summary>
        /// <returns>全部送れたか</returns>
        public static bool ServoOffExecuteAll()
        {
            var result = true;
            foreach (var motor in PanatermManager.Instance.EditDevices.Where(a => a != null && a.IsOnline).SelectMany(a => a.Childs).ToList())
            {
                motor.ForceServoOFF();
                // &= does not short-circuit, so every motor is sent the command even after a
                // failure.
                result &= motor.SendServoOFFCommand();
            }

            return result;
        }
    }
}
