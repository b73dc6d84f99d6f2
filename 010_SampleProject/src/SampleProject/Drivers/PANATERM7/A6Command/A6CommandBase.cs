using System;
using SampleProject.Drivers.WELVAREX7;

namespace SampleProject.Drivers.PANATERM7.A6Command
{
    public class A6CommandBase : CommandBase
    {
        /// <summary>Initializes a new instance of the <see cref="A6CommandBase" /> class.</summary>
        /// <param name="commandKind">電文処理識別.</param>
        /// <param name="commandMode">電文実行モード.</param>
        /// <param name="parameterSize">データ本体サイズ.</param>
        /// <param name="responseSize">応答受信サイズ.</param>
        public A6CommandBase(byte commandKind, byte commandMode, ushort parameterSize, ushort responseSize)
            : base(commandKind, commandMode, 3, responseSize)
        {
            this.ParameterSize = parameterSize;
        }

        /// <summary>
        /// Gets or sets <para>データ本体サイズ.</para>
        /// </summary>
        public ushort ParameterSize { get; set; }

        /// <summary>
        /// The data section length is added to the 3-byte header that CreateCommandbuffer builds.
        /// </summary>
        public override ushort SendDataSize => (ushort)(HeaderSize + this.ParameterSize);



        /// <summary>
        /// <para>送信するコマンドバッファの生成.</para>
        /// </summary>
        /// <returns>コマンドデータ.</returns>
        public override byte[] CreateCommandbuffer()
        {
            byte[] buf = new byte[HeaderSize];

            // Byte 0 holds the body length, so ParameterSize must fit in one byte; a larger value
            // makes Convert.ToByte throw.
            buf[0] = System.Convert.ToByte(this.ParameterSize);
            buf[1] = System.Convert.ToByte(this.TargetMotorNo);
            // Mode occupies the high nibble and kind the low one, so both must be 0..15; kind 3
            // with mode 4 gives 0x43.
            buf[2] = System.Convert.ToByte((this.CommandMode << 4) + this.CommandKind);
            return buf;
        }

        /// <summary>The mock's reply in the request's layout: it gives back what was sent.</summary>
        protected byte[] EchoResponse()
        {
            var data = this.GetDataSection();
            var reply = new byte[this.HeaderSize + data.Length + 1];
            reply[0] = (byte)(data.Length + 1);
            reply[1] = (byte)this.TargetMotorNo;
            reply[2] = (byte)((this.CommandMode << 4) + this.CommandKind);
            data.CopyTo(reply, 3);
            return reply;
        }
    }
}
