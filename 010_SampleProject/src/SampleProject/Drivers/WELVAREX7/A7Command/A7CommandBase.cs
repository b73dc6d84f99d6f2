/*
 * Base for A7-series commands. It stores the parameter and response sizes, derives the send sizes
 * from them, and writes the fixed nine-byte header that the USB check and subclasses rely on.
 * Subclasses supply the data section; CreateCommandbuffer returns only the header.
 */
using System;


namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// A7シリーズのコマンドのベースクラス
    /// </summary>
	public class A7CommandBase : CommandBase
    {
        /// <summary>送信データのオフセット</summary>
		protected const ushort SendDataSectionOffset = 6;
        /// <summary>受信データのオフセット</summary>
		const ushort RecieveDataSectionOffset = 6;

        /// <summary>
        /// A7コマンドのベースコマンドのコンストラクタ
        /// </summary>
        /// <param name="commandCom"></param>
        /// <param name="commandMode"></param>
        /// <param name="parameterSize"></param>
        /// <param name="responseSizeLow"></param>
        /// <param name="responseSizeHigh"></param>
        public A7CommandBase(byte commandCom, byte commandMode, ushort parameterSize, ushort responseSizeLow = 0, ushort responseSizeHigh = 0) : base(commandMode, commandCom, 9, 0)
        {
            // The base call passes commandMode as the kind and commandCom as the mode. As a
            // result, commandCom ends up in header byte 5 and commandMode in byte 6.
            this.ParameterSize = parameterSize;
            this.SendSizeHigh = responseSizeHigh;
            this.SendSizeLow = responseSizeLow;
        }

        /// <summary>
        /// A7コマンドのベースコマンドのコンストラクタ
        /// </summary>
        /// <param name="commandCom">コマンド</param>
        /// <param name="commandMode">モード</param>
        public A7CommandBase(byte commandCom, byte commandMode) : base(commandMode, commandCom, 9, 0)
        {
        }
        /// <summary>
        /// データサイズ
        /// </summary>
        public ushort ParameterSize
        {
            // ParameterSize drives both send sizes: SendDataSize is ParameterSize + 3 and
            // SendDataSectionSize is ParameterSize - 6, so 0x10 gives 19 and 10. Below 6 the
            // ushort result wraps; for example, 0 gives a section size of 65530.
            get; set;
        }

        /// <summary>
        /// 送信データのサイズ
        /// </summary>
        public override ushort SendDataSize => (ushort)(HeaderSize + ParameterSize - SendDataSectionOffset);
        /// <summary>
        /// 送信データセクションのサイズ
        /// </summary>
        public ushort SendDataSectionSize => (ushort)(SendDataSize - HeaderSize);

        /// <summary>
        /// Low側サイズ
        /// </summary>
        public ushort SendSizeLow
        {
            get; set;
        }

        /// <summary>
        /// High側サイズ
        /// </summary>
        public ushort SendSizeHigh
        {
            get;
            set;
        }

        /// <summary>
        /// コマンドバッファを作る
        /// </summary>
        /// <returns></returns>
        public override byte[] CreateCommandbuffer()
        {
            var data = new byte[HeaderSize];

            // Convert.ToByte throws OverflowException above 255. ParameterSize, TargetMotorNo and
            // both send sizes must therefore each fit in one byte.
            data[0] = Convert.ToByte(this.ParameterSize);
            data[1] = Convert.ToByte(TargetMotorNo);
            data[2] = 0x0E;
            data[3] = Convert.ToByte(SendSizeLow);
            data[4] = Convert.ToByte(SendSizeHigh);
            data[5] = Convert.ToByte(CommandMode);
            data[6] = Convert.ToByte(CommandKind);
            data[7] = 0xFF;
            data[8] = 0xFF;
            return data;
        }
    }
}
