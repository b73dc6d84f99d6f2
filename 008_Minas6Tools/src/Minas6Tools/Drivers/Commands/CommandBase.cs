using Minas6Tools.Drivers.Commands.Enums;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// ドライブコマンドのベースクラス. Subclasses build the frame and encode and decode the data
    /// section; the driver sends SendDataSize bytes and receives RecieveDataSize bytes.
    /// </summary>
    public class CommandBase
    {
        public CommandBase(byte commandKind, byte commandMode, ushort headerSize, ushort rcvDataSize)
        {
            this.HeaderSize = headerSize;
            this.CommandKind = commandKind;
            this.CommandMode = commandMode;
            this.RecieveDataSize = rcvDataSize;
        }

        /// <summary>コマンド結果</summary>
        public CommandResultTypes Result { get; set; }

        /// <summary>応答の最終バイト（エラーコード）</summary>
        public byte ErrorResultCode { get; set; }

        /// <summary>ターゲットモータ番号</summary>
        public int TargetMotorNo { get; set; }

        /// <summary>ヘッダデータサイズ</summary>
        public ushort HeaderSize { get; }

        /// <summary>送信データサイズ</summary>
        public virtual ushort SendDataSize => 0;

        /// <summary>受信データサイズ（ヘッダ + 応答）</summary>
        public ushort RecieveDataSize { get; }

        /// <summary>コマンド種別</summary>
        protected byte CommandKind { get; set; }

        /// <summary>コマンドのモード</summary>
        protected byte CommandMode { get; set; }

        /// <summary>データセクションを取得（無い場合は null）</summary>
        public virtual byte[] GetDataSection()
        {
            return null;
        }

        /// <summary>データセクションを設定する</summary>
        public virtual bool SetDataSection(byte[] data)
        {
            return true;
        }

        /// <summary>コマンドバッファ（ヘッダ）を作る</summary>
        public virtual byte[] CreateCommandbuffer()
        {
            return null;
        }
    }
}
