/*
 * Writes a 64-bit timestamp to the device as the first eight bytes of a ParameterSize-long buffer;
 * in mock mode the value is stored on the mock device instead.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using CyleVik;
    using SampleProject.Model.Managers;
    using SampleProject.Types.Enums;
    using SampleProject.Drivers.WELVAREX7.A7Command;

    /// <summary>
    /// タイムスタンプを書き込むコマンド (0x10 0x00) を生成する。
    /// </summary>
    public class ComSetTimestamp : A7CommandBase
    {
        private readonly ulong timeStamp;

        /// <summary>
        /// タイムスタンプを書き込むコマンドを初期化する。
        /// </summary>
        /// <param name="timeStamp">設定するタイムスタンプ</param>
        public ComSetTimestamp(ulong timeStamp)
            : base(0x10, 0x00, 0x16)
        {
            this.timeStamp = timeStamp;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータを取得する。
        /// </summary>
        /// <returns>データ書き込みセクションのバイトデータ</returns>
        public override byte[] GetDataSection()
        {
            byte[] data = new byte[this.ParameterSize];
            // BitConverter uses the platform's byte order and gives eight bytes for a ulong, so
            // ParameterSize must be at least 8, and any further bytes stay zero.
            byte[] timeStampBytes = BitConverter.GetBytes(this.timeStamp);
            for (int i = 0; i < timeStampBytes.Length; i++)
            {
                data[i] = timeStampBytes[i];
            }

            return data;
        }

        /// <summary>
        /// モックモードで通信するとき、DLL処理でなくここでソフトからの応答を作成する。
        /// </summary>
        /// <param name="productNo">プロダクト番号</param>
        /// <param name="serialNo">シリアル番号(クエリパラメータ値)</param>
        /// <returns>読み込んだ応答データ</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            var device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            // The mock device keeps the last value written, an unknown device is ignored, and
            // nothing is returned either way.
            device.Timestamp = this.timeStamp;
            return null;
        }
    }
}
