/*
 * Sends one stage of the reboot sequence. The caller sets CmdCounter to 0, 1 and 2 in turn on the
 * same instance, and each request carries the stage and the reboot mode as two bytes.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// ドライブ再起動（種別1・モード11）。送信 [段の番号(0, 1, 2), 再起動モード]、受信 [応答]。
    /// 3段を順に送ると再起動する。
    /// </summary>
    public class ComReboot : A6CommandBase
    {
        public ComReboot(int targetMotorNo, RebootMode rebootMode)
            : base(commandKind: 1, commandMode: 11, parameterSize: 2, responseSize: 2)
        {
            this.TargetMotorNo = targetMotorNo;
            this.RebootMode = rebootMode;
        }

        public RebootMode RebootMode { get; }

        /// <summary>段の番号（0, 1, 2）</summary>
        public byte CmdCounter { get; set; }

        public override byte[] GetDataSection()
        {
            return new[] { this.CmdCounter, (byte)this.RebootMode };
        }
    }
}
