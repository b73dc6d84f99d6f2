namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// アラームクリア. 0x09_0x4: no body, reply error code only.
    /// </summary>
    public class ComAlarmClear : A6CommandBase
    {
        public ComAlarmClear()
            : base(commandKind: 9, commandMode: 4, parameterSize: 0, responseSize: 1)
        {
        }
    }
}
