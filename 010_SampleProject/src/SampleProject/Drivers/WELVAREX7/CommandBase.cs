using System;


namespace SampleProject.Drivers.WELVAREX7
{
    /// <summary>
    /// WELVAREX_7.0 とモータドライバのコマンドのベースクラス
    /// </summary>
    [Serializable]
    public class CommandBase
    {
        /// <summary>
        /// Base for every drive command. Subclasses build the frame, encode and decode the data
        /// section, and supply simulated replies.
        /// </summary>
        private int targetMotorNo;

        /// <summary>
        /// ベースコマンドのコンストラクタ
        /// </summary>
        /// <param name="commandKind"></param>
        /// <param name="commandMode"></param>
        /// <param name="headerSize"></param>
        /// <param name="rcvDataSize"></param>
        public CommandBase(byte commandKind, byte commandMode, ushort headerSize, ushort rcvDataSize = 0)
        {
            // The A7 constructors pass their arguments here swapped. CommandKind receives
            // commandMode and CommandMode receives commandCom, so the names here do not match the
            // A7 meaning.
            this.HeaderSize = headerSize;
            this.CommandKind = commandKind;
            this.CommandMode = commandMode;
            RecieveDataSize = rcvDataSize;
        }

        /// <summary>
        /// コマンド結果
        /// </summary>
        public Enums.CommandResultTypes Result
        {
            get;
            set;
        }
        /// <summary>
        /// エラーのキー
        /// </summary>
        public byte ErrorResultCode
        {
            get;
            set;
        }
        /// <summary>
        /// ターゲットモータ番号
        /// </summary>
        public int TargetMotorNo
        {
            get
            {
                return this.targetMotorNo;
            }
            set
            {
                this.targetMotorNo = value;
            }
        }

        /// <summary>
        /// ヘッダデータサイズ
        /// </summary>
        public ushort HeaderSize { get; }

        /// <summary>
        /// 送信データサイズ
        /// </summary>
        public virtual ushort SendDataSize => 0;


        /// <summary>
        /// 受信データサイズ
        /// </summary>
        public ushort RecieveDataSize{ get; }

        /// <summary>
        /// 送信バッファ
        /// </summary>
        public byte[] SendAllData
        {
            get;
            internal set;
        }
        /// <summary>
        /// 受信バッファ
        /// </summary>
        public byte[] RecieveAllData
        {
            get;
            internal set;
        }

        /// <summary>
        /// コマンド種別
        /// </summary>
        protected byte CommandKind
        {
            get;
            set;
        }
        /// <summary>
        /// コマンドのモード
        /// </summary>
        protected byte CommandMode
        {
            get;
            set;
        }

        /// <summary>
        /// データセクションを取得
        /// </summary>
        /// <returns></returns>
        public virtual byte[] GetDataSection()
        {
            // The base defaults are no data (null), success for decoding (true) and no frame
            // (null). Callers must handle null from any command that does not override these.
            return null;
        }

        /// <summary>
        /// データセクションを設定する関数
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public virtual bool SetDataSection(byte[] data)
        {
            return true;
        }

        /// <summary>
        /// コマンドバッファを作る関数
        /// </summary>
        /// <returns></returns>
        public virtual byte[] CreateCommandbuffer()
        {
            return null;
        }

        /// <summary>
        /// データベースコマンド用のダミーレスポンスを作る関数
        /// </summary>
        /// <param name="productNo"></param>
        /// <param name="serialNo"></param>
        /// <returns></returns>
        public virtual byte[] DummyResponse( string productNo, string serialNo )
        {
            return null;
        }
        /// <summary>
        /// WelvaRexUnitTest用のダミーレスポンスを設定する関数
        /// </summary>
        /// <param name="responseCase">レスポンスケース</param>
        /// <param name="productNo"></param>
        /// <param name="serialNo"></param>
        /// <returns></returns>
        public virtual bool UnitTestResponse( SampleProject.Types.Enums.UnitTestCommandResponseCase responseCase, string productNo, string serialNo)
        {
            return true;
        }
    }
}
