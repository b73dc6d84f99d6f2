/*
 * Holds one amp's serial connection settings and marks them for DataContract serialization.
 * PortInt takes the number from Port by removing "COM" and parsing the rest, so "COM3" gives 3,
 * while an empty or non-numeric port gives null. A new instance starts with every serial enum set
 * to Unuspported, an empty port and address 0. ProtocolType is not set and keeps its default enum
 * value.
 */
using System;
using System.Runtime.Serialization;
using SampleProject.Types.Enums;

namespace SampleProject.Model.AmpConnect
{
    /// <summary>シリアルポートの設定情報クラス</summary>
    [Serializable()]
    [DataContract(IsReference = true)] //これを付けないとシリアライズでエラーになる
    public class SerialOptions : ICloneable
    {
        /// <summary>
        /// ボーレート
        /// </summary>
        [DataMember()]
        public Baudrates Baundrate { get; set; }

        /// <summary>データビット</summary>
        [DataMember()]
        public DataBits DataBit { get; set; }

        /// <summary>パリティビット</summary>
        [DataMember()]
        public ParityBits ParityBit { get; set; }

        /// <summary>ストップビット</summary>
        [DataMember()]
        public StopBits StopBit { get; set; }

        /// <summary>ポート</summary>
        [DataMember()]
        public string Port { get; set; }

        /// <summary>ポート番号を取得</summary>
        public int? PortInt =>
            Port != null && int.TryParse(Port.Replace("COM", string.Empty), out int result)
            ? (int?)result
            : null;

        /// <summary>デバイスアドレス</summary>
        [DataMember()]
        public int DeviceAddress { get; set; }

        /// <summary>プロトコルタイプ</summary>
        [DataMember()]
        public ProtocolTypes ProtocolType { get; set; }

        /// <summary>シリアル設定情報クラスの初期化</summary>
        public SerialOptions()
        {
            // These defaults mean no serial setting has been chosen yet. An unconfigured instance
            // therefore has a PortInt of null, because the empty Port does not parse as a number.
            Baundrate = Baudrates.Unuspported;
            DataBit = DataBits.Unuspported;
            ParityBit = ParityBits.Unuspported;
            StopBit = StopBits.Unuspported;
            Port = string.Empty;
            DeviceAddress = 0;
        }

        /// <summary>
        /// MemberwiseClone copies the enum, int and string fields, so changing a setting on the
        /// copy leaves the original unchanged.
        /// </summary>
        public object Clone()
        {
            // The cast does not change the result, because the method still returns it as object
            // and callers must cast again.
            return (SerialOptions)MemberwiseClone();
        }
    }
}
