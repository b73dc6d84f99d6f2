namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// アラーム状態読込. 0x09_0xD: no body, reply [mode, alarm No., warning No.] + error code;
    /// 0 means none.
    /// </summary>
    public class ComGetAlarm : A6CommandBase
    {
        public ComGetAlarm()
            : base(commandKind: 9, commandMode: 13, parameterSize: 0, responseSize: 4)
        {
        }

        public int ErrorNo { get; private set; }

        public int WarningNo { get; private set; }

        public override bool SetDataSection(byte[] data)
        {
            this.ErrorNo = data[1];
            this.WarningNo = data[2];
            return true;
        }
    }
}
