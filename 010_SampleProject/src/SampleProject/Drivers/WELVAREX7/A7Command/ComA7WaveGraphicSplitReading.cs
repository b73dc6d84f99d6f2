/*
 * Reads one block of waveform-graphic samples for a single channel from the amplifier, and builds
 * a fake reply for a mock device. The constructor sets the sample count from Is16bit.
 * GetDataSection sends the block number and channel. SetDataSection unpacks the reply's 8-byte
 * timestamp into TimeStampData and the samples into ResultData. DummyResponse builds a raw frame
 * whose samples are a ramp made from the channel and block number, or a cosine-derived pattern for
 * digital channels, and it resets the device's wave timestamp when block 0 is requested.
 */
using CyleVik;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Utility;
using System;
using System.Linq;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// A7波形グラフィック機能データ分割読み
    /// </summary>
    public class ComA7WaveGraphicSplitReading : A7CommandBase
    {
        /// <summary>
        /// Sample count per block in 16-bit mode. 32-bit mode uses 64 samples, so both modes carry
        /// 256 bytes of sample data.
        /// </summary>
        public const int DataBytes = 128;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ComA7WaveGraphicSplitReading(byte dataBlockNo, byte channel, bool is16bit = true) : base(0x0A, 0x06, 0x0A, 0x00, 0x00)
        {
            DataBlockNo = dataBlockNo;
            Channel = channel;
            Is16bit = is16bit;

            // The array length chosen here drives the parsing loop in SetDataSection, and so
            // decides how many reply bytes are read.
            if (Is16bit)
            {
                ResultData = new int[DataBytes];
            }
            else
            {
                ResultData = new int[64];
            }
        }

        /// <summary>
        /// データブロック番号プロパティ
        /// </summary>
        public byte DataBlockNo { get; private set; } = 0;

        /// <summary>
        /// 読みだしChプロパティ
        /// </summary>
        public byte Channel { get; private set; } = 0;

        /// <summary>
        /// データプロパティ
        /// </summary>
        public int[] ResultData { get; private set; } = null;


        /// <summary>
        /// タイムスタンプの波形プロパティ
        /// </summary>
        public ulong TimeStampData { get; private set; } = 0;

        /// <summary>
        /// 16ビット指定
        /// </summary>
        public bool Is16bit { get; private set; }

        /// <summary>
        /// データ部の取得
        /// </summary>
        /// <returns>byte[]</returns>
        public override byte[] GetDataSection()
        {
            // ParameterSize comes from the base class and must be at least 4. Only bytes 0 and 1
            // carry values, and every other byte stays zero.
            byte[] bytes = new byte[ParameterSize];
            bytes[0] = DataBlockNo;
            bytes[1] = Channel; // 読出しChを指定。
            bytes[2] = 0; // Reserve();
            bytes[3] = 0; // Reserve();

            return bytes;
        }

        /// <summary>
        /// 応答データから、データ部の設定
        /// </summary>
        /// <param name="data">byte[]</param>
        /// <returns>bool</returns>
        public override bool SetDataSection(byte[] data)
        {
            // In the reply, bytes 0–3 are skipped, bytes 4–11 hold the timestamp and the samples
            // start at byte 12. Example in 16-bit mode: sample i sits at 12 + 2i, so the last
            // sample (i = 127) ends at byte 267. In 32-bit mode, sample 63 at 12 + 4 × 63 also
            // ends at byte 267.
            int index = 4;
            TimeStampData = BitConverter.ToUInt64(data, index);

            index += 8;

            for (int i = 0; i < ResultData.Length; i++)
            {
                if (Is16bit)
                {
                    ResultData[i] = BitConverter.ToInt16(data, index);
                    index += 2;
                }
                else
                {
                    ResultData[i] = BitConverter.ToInt32(data, index);
                    index += 4;
                }
            }
            return true;
        }

        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            Device device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device is null)
            {
                return null;
            }

            // The fake frame holds the header and the echoed block and channel in bytes 0–12, the
            // timestamp in bytes 13–20 and the samples from byte 21 onward. Any byte that is never
            // written stays zero.
            byte[] byteArray = new byte[279];

            byteArray[0] = 0xFF;  // 送信先SID

            byteArray[1] = 0x00;  // 送信元SID

            // FRAME[コマンド共通]
            byteArray[2] = 0x0E;  // データ長
            byteArray[3] = 0x13;  // シーケンス番号/パケット種別[パケット種別／応答要求]
            byteArray[4] = 0x01;  // シーケンス番号/パケット種別[シーケンス番号]
            byteArray[5] = 0x0A;  // コマンドモード
            byteArray[6] = 0x06;  // コマンド種別

            byteArray[7] = 0xFF;  // エラーステータス（詳細なエラー情報要求）
            byteArray[8] = 0xFF;

            byteArray[9] = DataBlockNo; // データブロック番号
            byteArray[10] = Channel; // 読出しChを指定

            // FRAME[コマンド固有]
            byteArray[11] = 0xFF;  // データ情報
            byteArray[12] = 0xFF;
            int index = 13;

            // Block 0 starts a new read, so the wave timestamp is taken from the current time only
            // then, and later blocks report against that same value.
            if (DataBlockNo == 0 )
            {
                device.TimestampWave = DateTimeHelper.ConvertDateTimeToTimeStampA7Format(System.DateTime.Now);
            }

            // When the device timestamp is 0, eight zero bytes are sent. Otherwise the elapsed
            // value TimestampWave − Timestamp is sent in BitConverter byte order, clamped to 0
            // when the wave stamp is the earlier of the two.
            byte[] timestampBytes = device.Timestamp == 0 ? new byte[8] : BitConverter.GetBytes(device.TimestampWave < device.Timestamp ? 0 :device.TimestampWave - device.Timestamp);

            for (int i = 0; i < 8; i++)
            {
                byteArray[index++] = timestampBytes[i];
            }

            // If no edited amplifier matches the serial number, or the channel is not in use, the
            // frame is returned with only the header and timestamp, and all sample bytes stay
            // zero.
            ServoAmp amp = WelvarexManager.Instance.EditDevices.Where(d => d.SerialNo == serialNo).FirstOrDefault();
            if (amp is null)
            {
                return byteArray;
            }

            //認識していないチャンネル
            if (!amp.WaveGraphicParameter.MeasurementParameter.IsUsed(Channel))
            {
                return byteArray;
            }

            if (!amp.WaveGraphicParameter.MeasurementParameter.IsDigitalCh(Channel))
            {
                if (Is16bit)
                {
                    for (int i = 0; i < DataBytes; i++)
                    {
                        // Each ramp sample is Channel × (DataBlockNo + 1) + i, written low byte
                        // first. Example: channel 2, block 1, i = 3 gives 2 × 2 + 3 = 7, written
                        // as 0x07, 0x00.
                        Int16 sendVal = (Int16)(Channel * (DataBlockNo + 1)+i);

                        byteArray[index++] = (byte)((sendVal) & 0x00FF);
                        byteArray[index++] = (byte)((sendVal >> 8) & 0x00FF);
                    }
                }
                else
                {
                    for (int i = 0; i < 64; i++)
                    {
                        // The value is first narrowed to Int16 and then sign-extended to Int32, so
                        // the two upper bytes are 0x00 for non-negative values and 0xFF for
                        // negative ones.
                        Int32 sendVal = (Int16)(Channel * (DataBlockNo + 1) + i);

                        byteArray[index++] = (byte)((sendVal) & 0x000000FF);
                        byteArray[index++] = (byte)(((sendVal) & 0x0000FF00) >> 8);
                        byteArray[index++] = (byte)(((sendVal) & 0x00FF0000) >> 16);
                        byteArray[index++] = (byte)(((sendVal) & 0xFF000000) >> 24);

                    }
                }
            }
            else
            {
                // Digital channels get 128 two-byte values whatever Is16bit says. Math.Cos takes
                // radians and the int cast truncates toward zero, so each value lies in -1..1. For
                // i = 0 the value is 1, written as 0x01, 0x00.
                for (int i = 0; i < DataBytes; i++)
                {
                    Int32 sendVal = (int)(Math.Cos(i * 45));
                    byteArray[index++] = (byte)((sendVal) & 0x00FF);
                    byteArray[index++] = (byte)((sendVal >> 8) & 0x00FF);
                }
            }

            return byteArray;
        }
    }
}
