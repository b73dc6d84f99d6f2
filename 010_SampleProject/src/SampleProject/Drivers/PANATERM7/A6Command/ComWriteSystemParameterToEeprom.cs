/*
 * Defines the kind-7, mode-5 A6 command with no parameter bytes and a one-byte response size.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>システムパラメータのEEPROM書込（種別7・モード5）。送信なし、受信なし。</summary>
    public class ComWriteSystemParameterToEeprom : A6CommandBase
    {
        public ComWriteSystemParameterToEeprom()
            : base(commandKind: 7, commandMode: 5, parameterSize: 0, responseSize: 1)
        {
        }
    }
}
