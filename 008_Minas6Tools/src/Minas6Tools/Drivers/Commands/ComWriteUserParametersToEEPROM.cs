namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ユーザーパラメータEEPROM書込. 0x07_0x2, no body, reply error code only.
    /// </summary>
    public class ComWriteUserParametersToEEPROM : A6CommandBase
    {
        public ComWriteUserParametersToEEPROM()
            : base(commandKind: 7, commandMode: 2, parameterSize: 0, responseSize: 1)
        {
        }
    }
}
