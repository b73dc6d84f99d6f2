namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// A6 frame: a 3-byte header (body size, motor number, mode &lt;&lt; 4 | kind) and the body;
    /// the reply is the same header, responseSize bytes of data, the last of them the error code.
    /// </summary>
    public class A6CommandBase : CommandBase
    {
        /// <param name="commandKind">電文処理識別</param>
        /// <param name="commandMode">電文実行モード</param>
        /// <param name="parameterSize">データ本体サイズ</param>
        /// <param name="responseSize">応答受信サイズ（エラーコード含む）</param>
        public A6CommandBase(byte commandKind, byte commandMode, ushort parameterSize, ushort responseSize)
            : base(commandKind, commandMode, 3, (ushort)(3 + responseSize))
        {
            this.ParameterSize = parameterSize;
            this.ResponseSize = responseSize;
        }

        /// <summary>データ本体サイズ</summary>
        public ushort ParameterSize { get; set; }

        /// <summary>応答データサイズ（エラーコード含む）</summary>
        public ushort ResponseSize { get; }

        /// <summary>受信バッファ内の応答データ開始位置</summary>
        public int RecieveDataStartIndex => HeaderSize;

        public override ushort SendDataSize => (ushort)(HeaderSize + this.ParameterSize);

        public override byte[] CreateCommandbuffer()
        {
            byte[] buf = new byte[HeaderSize];
            buf[0] = System.Convert.ToByte(this.ParameterSize);
            buf[1] = System.Convert.ToByte(this.TargetMotorNo);
            buf[2] = System.Convert.ToByte((this.CommandMode << 4) + this.CommandKind);
            return buf;
        }
    }
}
