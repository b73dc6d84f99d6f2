namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// 7セグ表示制御: makes the drive's display blink so the user can tell which drive is which.
    /// 0x01_0xE: body [1], reply error code only.
    /// </summary>
    public class Com7SegCtrl : A6CommandBase
    {
        public Com7SegCtrl()
            : base(commandKind: 1, commandMode: 14, parameterSize: 1, responseSize: 1)
        {
        }

        public override byte[] GetDataSection()
        {
            return new byte[] { 0x01 };
        }
    }
}
