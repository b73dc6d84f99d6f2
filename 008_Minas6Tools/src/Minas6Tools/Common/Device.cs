namespace Minas6Tools.Common
{
    /// <summary>
    /// One drive as found by Search or handed in by the main program: what identifies it on the
    /// USB bus, what it reported, and the values the gantry file keeps with it.
    /// </summary>
    public class Device
    {
        /// <summary>製品型式</summary>
        public string Model { get; set; }

        /// <summary>製造番号</summary>
        public string Serial { get; set; }

        /// <summary>ニックネーム</summary>
        public string NickName { get; set; }

        /// <summary>USB番号（接続に成功した番号を覚える）</summary>
        public int UsbNo { get; set; }

        /// <summary>製品情報</summary>
        public Product Product { get; set; }

        /// <summary>エンコーダ１回転内位置</summary>
        public int SingleTurnData { get; set; }

        /// <summary>エンコーダ多回転データ</summary>
        public int MultiTurnData { get; set; }

        public string CPU1Version { get; set; }

        public string CPU1Revision { get; set; }

        public string CPU2Version { get; set; }

        public string CPU2Revision { get; set; }

        /// <summary>接続できたか</summary>
        public bool Online { get; set; }

        /// <summary>電子ギア分子</summary>
        public ulong ElectricGearNumerator { get; set; }

        /// <summary>電子ギア分母</summary>
        public ulong ElectricGearDenominator { get; set; }

        /// <summary>原点オフセット</summary>
        public int HomeOffset { get; set; }

        /// <summary>方向（PolarityTypes の値）</summary>
        public int Polarity { get; set; }
    }
}
