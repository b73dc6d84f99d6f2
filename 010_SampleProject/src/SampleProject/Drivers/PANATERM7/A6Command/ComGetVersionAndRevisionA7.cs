/*
 * Requests version or revision text for a main/sub item pair, sent as the two body bytes, and
 * formats three reply characters as "X.YZ" into VersionOrRevisionInfo. UnitTestResponse runs the
 * canned DummyResponse through SetDataSection, so the parse can be checked without a device.
 */
namespace SampleProject.Drivers.PANATERM7.A6Command
{
    using System;
    using SampleProject.Drivers.WELVAREX7;

    /// <summary>
    /// <para>バージョン・リビジョン情報取得.</para>
    /// </summary>
    public class ComGetVersionAndRevisionA7 : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComGetVersionAndRevisionA7" /> class.</summary>
        /// <param name="selectMain">読み出し項目メイン選択.</param>
        /// <param name="selectSub">読み出し項目サブ選択.</param>
        public ComGetVersionAndRevisionA7(GetVersionAndRevisionSelectMainA7 selectMain, int selectSub)
            : base(commandKind: 0, commandMode: 12, parameterSize: 2, responseSize: 8)
        {
            this.SelectMain = (int)selectMain;
            this.SelectSub = selectSub;
        }

        public int SelectMain { get; private set; }

        public int SelectSub { get; private set; }

        public string VersionOrRevisionInfo { get; private set; } = string.Empty;

        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // Convert.ToByte throws OverflowException if either selector is outside 0 to 255.
            command[0] = System.Convert.ToByte(this.SelectMain);
            command[1] = System.Convert.ToByte(this.SelectSub);

            return command;
        }

        /// <inheritdoc />
        public override bool SetDataSection(byte[] data)
        {
            // Bytes 2, 4 and 5 become characters and byte 3 is skipped. For example, '2', '.',
            // '0', '5' at indices 2 to 5 give "2.05".
            this.VersionOrRevisionInfo = $"{((char)data[2]).ToString()}.{((char)data[4]).ToString()}{((char)data[5]).ToString()}";
            return true;
        }

        /// <inheritdoc />
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // The first three bytes follow CreateCommandbuffer's header layout, with 0xC0 from (12
            // << 4) + 0. The two selectors come next, so the text bytes sit at section indices 2
            // to 5 once the header is stripped.
            return new byte[] { 8, 1, 0xC0, (byte)this.SelectMain, (byte)this.SelectSub, 0x33, 0x2E, 0x31, 0x41, 0, 0 };
        }

        /// <inheritdoc />
        public override bool UnitTestResponse(Types.Enums.UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            byte[] wholeResponse = this.DummyResponse(string.Empty, string.Empty);
            // This strips HeaderSize bytes so that SetDataSection sees the section with the
            // selectors at indices 0 and 1.
            byte[] sectionResponse = new byte[wholeResponse.Length - this.HeaderSize];
            Buffer.BlockCopy(wholeResponse, (int)this.HeaderSize, sectionResponse, 0, sectionResponse.Length);

            this.SetDataSection(sectionResponse);

            return true;
        }
    }
}
