using System.Text;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// アンプ型式読込. 0x00_0x5: no body, reply 12 ASCII characters + error code.
    /// </summary>
    public class ComGetModel : A6CommandBase
    {
        public ComGetModel()
            : base(commandKind: 0, commandMode: 5, parameterSize: 0, responseSize: 13)
        {
        }

        public string Model { get; private set; }

        public override bool SetDataSection(byte[] data)
        {
            this.Model = Encoding.ASCII.GetString(data, 0, 12).TrimEnd('\0', ' ', '*');
            return true;
        }
    }
}
