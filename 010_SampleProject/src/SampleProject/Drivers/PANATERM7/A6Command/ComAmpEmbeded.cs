using System.Linq.Expressions;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// <para>サーボアンプ同梱情報リードコマンド.</para>
    /// <para>0xA6_0x0C_0x01.</para>
    /// <para>電報種別6byte + 本体データ129byte.</para>
    /// </summary>
    public class ComAmpEmbeded : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComAmpEmbeded" /> class.</summary>
        public ComAmpEmbeded()
            : base(1, 12, 129, 129 + 1)
        {
        }

        /// <summary>
        /// Never assigned, so command[0] is always 0.
        /// </summary>
        private readonly byte mode;

        /// <summary>
        /// 電文本体データセット.
        /// </summary>
        /// <returns>電文本体データセット.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];

            // 予約 固定値
            for (int i = 0; i < 129; i++)
            {
                // A new byte array is already zero, so this loop changes nothing; it also assumes
                // ParameterSize is exactly 129.
                command[i] = 0x00;
            }

            // 応答データ数 固定値
            command[0] = this.mode;

            return command;
        }
    }
}
