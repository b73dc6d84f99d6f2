namespace SampleProject.Drivers.PANATERM7.A6Command
{
    /// <summary>
    /// リニアモータ自動設定コマンド.
    /// <para>電文種別 0xA6.</para>
    /// <para>電文処理カテゴリ 0x3.</para>
    /// <para>電文処理識別 0x5.</para>
    /// <para>電文実行モードは固定コマンドのため 設定不要.</para>
    /// <para>サブコードはステータスコマンド送信毎に変更が必要.</para>
    /// </summary>
    public class ComLinearAutoSetup : A6CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="ComLinearAutoSetup" /> class.</summary>
        public ComLinearAutoSetup()
            : base(commandKind: 3, commandMode: 5, parameterSize: 14, responseSize: 17)
        {
            this.SendData = new byte[14];
            this.RecvData = new byte[17];
        }

        /// <summary>Gets or sets 送信データ.</summary>
        public byte[] SendData { get; set; }

        /// <summary>Gets or sets 受信データ.</summary>
        public byte[] RecvData { get; set; }

        /// <summary>
        /// <para>電文本体データセット.</para>
        /// </summary>
        /// <returns>電文本体データ.</returns>
        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            // SendData is copied into a buffer of ParameterSize bytes, so it must not be longer
            // than 14 bytes or the copy throws.
            for (int i = 0; i < this.SendData.Length; i++)
            {
                command[i] = this.SendData[i];
            }

            return command;
        }

        /// <summary>
        /// <para>電文本体データセット.</para>
        /// </summary>
        /// <param name="data">受信データ.</param>
        /// <returns>処理成否.</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Copies RecvData.Length bytes, so the received body must hold at least 17 bytes.
            for (int i = 0; i < this.RecvData.Length; i++)
            {
                this.RecvData[i] = data[i];
            }

            return true;
        }
    }
}
