using System.Linq;
using System.Text;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// アンプニックネーム読込: the nickname is held in objects 18/77 and 18/78, four bytes each;
    /// their non-zero bytes, low byte first, are the name's characters.
    /// </summary>
    public class ComReadAmpNickName : ComReadObjectParameters
    {
        public ComReadAmpNickName()
            : base(new InputTypes() { Assort = 18, No = 77 }, new InputTypes() { Assort = 18, No = 78 })
        {
        }

        /// <summary>ニックネーム（未設定は空文字）</summary>
        public string NickName { get; private set; } = string.Empty;

        public override bool SetDataSection(byte[] data)
        {
            base.SetDataSection(data);
            var bytes = this.Data.SelectMany(x => System.BitConverter.GetBytes(x.Value)).Where(x => x != 0).ToArray();
            this.NickName = Encoding.Default.GetString(bytes);
            return true;
        }
    }
}
