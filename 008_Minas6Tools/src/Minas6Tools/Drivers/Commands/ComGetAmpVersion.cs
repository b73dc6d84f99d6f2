using System.Text;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ソフトバージョン読込. 0x00_0xC: body [main (CPU), sub (0: version, 1-: revision)], reply
    /// two bytes, five ASCII characters ("01.23") and the error code.
    /// </summary>
    public class ComGetAmpVersion : A6CommandBase
    {
        private readonly int main;

        private readonly int sub;

        public ComGetAmpVersion(int main, int sub)
            : base(commandKind: 0, commandMode: 12, parameterSize: 2, responseSize: 8)
        {
            this.main = main;
            this.sub = sub;
        }

        public string Version { get; private set; }

        public override byte[] GetDataSection()
        {
            return new byte[] { (byte)this.main, (byte)this.sub };
        }

        public override bool SetDataSection(byte[] data)
        {
            this.Version = Encoding.ASCII.GetString(data, 2, 5).TrimEnd('\0', ' ', '*');
            return true;
        }
    }
}
