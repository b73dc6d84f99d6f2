/*
 * Uses kind 3 and mode 4, the same as ComReadGenericParameter; the two differ only in the body,
 * here function 0x01 with expansion byte 0x02, and this class does not decode the reply.
 */
namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// 汎用パラメータEEPROM書込. 0x03_0x4: body [0x01, 0x02 (general parameters), 0, 0, 0].
    /// </summary>
    public class ComWriteGenericParametersToEEPROM : A6CommandBase
    {
        public ComWriteGenericParametersToEEPROM()
            : base(commandKind: 3, commandMode: 4, parameterSize: 5, responseSize: 6)
        {
        }

        public override byte[] GetDataSection()
        {
            return new byte[] { 0x01, 0x02, 0x00, 0x00, 0x00 };
        }
    }
}
