/*
 * Carries the A7 waveform measurement settings, a mode plus eight channel selections, between
 * request and reply. GetDataSection serialises SendParameter, and SetDataSection fills
 * RecvParameter from a reply's data section. DummyResponse builds a 23-byte fake reply from the
 * matching device in WelvarexManager's edit list.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using System.Linq;

namespace SampleProject.Drivers.WELVAREX7.A7Command
{
    /// <summary>
    /// A7シリーズの波形グラフ計測用のコマンド
    /// </summary>
    public class ComA7WaveGraphicMeasurement : A7CommandBase
    {
        /// <summary>
        /// チャンネル数
        /// </summary>
        public const int ChannelCount = 8;

         /// <summary>
        /// A7シリーズの波事グラフのコマンドのコンストラクタ
        /// </summary>
        public ComA7WaveGraphicMeasurement()
            : base(0x0A, 0x07, 0x1B, 0, 0)
        {
            // ParameterSize 0x1B gives a 21-byte send section, and header bytes 5 and 6 become
            // 0x0A and 0x07. Both parameter objects are created with ChannelCount, the count that
            // every loop below walks.
            SendParameter = new WaveGraphicMeasurementParameter(ChannelCount);
            RecvParameter = new WaveGraphicMeasurementParameter(ChannelCount);
        }

        /// <summary>
        /// 送信する計測のパラメータ
        /// </summary>
        public WaveGraphicMeasurementParameter SendParameter { get; set; }

        /// <summary>
        /// 受信する計測のパラメータ
        /// </summary>
        public WaveGraphicMeasurementParameter RecvParameter { get; set; }

        /// <summary>
        /// データセクションを取得
        /// </summary>
        /// <returns></returns>
        public override byte[] GetDataSection()
        {
            // Byte 0 is the mode and bytes 1 to 8 are the channels; bytes 9 to 20 stay zero.
            var data = new byte[SendDataSectionSize];

            var index = 0;

            data[index++] = (byte)SendParameter.Mode;

            for (int i = 0; i < ChannelCount; i++)
            {
                data[index++] = (byte)SendParameter.Channels[i];
            }

            return data;
        }

        /// <summary>
        /// データセクションを設定する
        /// </summary>
        /// <param name="data"></param>
        /// <returns></returns>
        public override bool SetDataSection(byte[] data)
        {
            var index = 0;

            // Reads from index 0, so data must start at the data section. Nine bytes are consumed
            // and the result is always true.
            RecvParameter.Mode = (Types.Enums.WaveGraphicMode)data[index++];

            for (int i = 0; i < ChannelCount; i++)
            {
                RecvParameter.Channels[i] = data[index++];
            }

            return true;
        }

        /// <summary>
        /// ダミー応答
        /// </summary>
        /// <param name="productNo"></param>
        /// <param name="serialNo"></param>
        /// <returns></returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var recieveBuffer = new byte[23];

            // The header is fixed rather than taken from the command: byte 1 is always 1 whatever
            // TargetMotorNo is. Bytes 5 and 6 match this command's 0x0A and 0x07.
            recieveBuffer[0] = 20;
            recieveBuffer[1] = 1;
            recieveBuffer[2] = 0x0E;
            recieveBuffer[3] = 0x00;
            recieveBuffer[4] = 0x00;
            recieveBuffer[5] = 0x0A;
            recieveBuffer[6] = 0x07;
            recieveBuffer[7] = 0xFF;
            recieveBuffer[8] = 0xFF;

            recieveBuffer[9] = 0x00;

            var index = 10;
            var device = WelvarexManager.Instance.EditDevices.Where(d => d.ProductNo == productNo && d.SerialNo == serialNo).FirstOrDefault();
            // Without a matching device, bytes 10 to 22 stay zero. With one, the channels fill
            // bytes 10 to 17, bytes 18 to 21 are 0xFF and byte 22 is zero. Read from byte 9, this
            // decodes as mode 0.
            if (device != null)
            {
                for (var i = 0; i < ChannelCount; i++)
                {
                    recieveBuffer[index++] = (byte)device.WaveGraphicParameter.MeasurementParameter.Channels[i];
                }

                for (var i = 0; i < 4; i++)
                {
                    recieveBuffer[index++] = 0xFF;
                }

                recieveBuffer[index] = 0x00;
            }

            return recieveBuffer;
        }
    }
}
