/*
 * Reads one 64-entry block of extended FFT data of a chosen type. GetDataSection sends the type
 * and the block number. SetDataSection decodes the samples after a 12-byte preamble into floats,
 * rounded floats, 32-bit integers, or 40 shorts plus 44 floats, chosen by DataType. Two bits of
 * ErrorResultCode are exposed as flags. In mock mode DummyResponse fills the result arrays and
 * DataNum directly. It rejects out-of-range blocks with code 136 and makes reads of type value 0,
 * block 0 wait five seconds under code 129.
 */
namespace SampleProject.Drivers.PANATERM7.A7Command
{
    using System;
    using CyleVik;
    using SampleProject.Model.Managers;
    using SampleProject.Types.Enums;
    using SampleProject.Drivers.WELVAREX7.A7Command;

    /// <summary>
    /// 拡張FFTデータの読み出しを行うコマンド (0x0A 0x05) を生成する。
    /// </summary>
    public class ComReadA7ExtendFFTData : A7CommandBase
    {
        /// <summary>
        /// Entries per block; every result array except ResultShortData has this length.
        /// </summary>
        private const int DataNumPerBlock = 64;

        /// <summary>
        /// 拡張FFTデータの読み出しを行うコマンドを初期化する。
        /// </summary>
        /// <param name="dataType">読み出しデータ種類</param>
        /// <param name="dataBlockNo">ブロック番号</param>
        public ComReadA7ExtendFFTData(FftDataType dataType, byte dataBlockNo)
            : base(0x0A, 0x05, 0x10)
        {
            this.DataType = dataType;
            this.DataBlockNo = dataBlockNo;
        }

        /// <summary>
        /// 読み出しデータ種類を取得または設定する。
        /// </summary>
        public FftDataType DataType
        {
            get;
            set;
        }

        /// <summary>
        /// ブロック番号を取得または設定する。
        /// </summary>
        public byte DataBlockNo
        {
            get;
            set;
        }

        // 以下データ部

        /// <summary>
        /// データ個数を取得する。
        /// </summary>
        public int DataNum
        {
            get;
            private set;
        }

        /// <summary>
        /// データコードを取得する。
        /// </summary>
        public int[] ResultData
        {
            get;
            private set;
        }

        /// <summary>
        /// データ値を取得する。一度にブロック毎モードで 64 個までのデータを読み出せる。
        /// 読み出したブロックに該当するデータが格納された場合も配列の要素数は 64 固定で余りが 0 で埋められる。
        /// </summary>
        public double[] ResultDoubleData
        {
            get;
            private set;
        }

        /// <summary>
        /// データ値を取得する(データ番号は専用でshortとした)。
        /// </summary>
        public short[] ResultShortData
        {
            get;
            private set;
        }

        /// <summary>
        /// サーボアラーム発生確定エラーの成否を取得する。
        /// </summary>
        public bool ResultIsServoAlarmError
        {
            // Bit 1 is value 2 and bit 2 is value 4, so a code of 6 sets both flags, while the
            // mock codes 129 and 136 set neither.
            get { return (this.ErrorResultCode & (1 << 1)) > 0; }
        }

        /// <summary>
        /// トルク飽和エラー発生確定エラーの成否を取得する。
        /// </summary>
        public bool ResultIsTorqueSaturationError
        {
            get { return (this.ErrorResultCode & (1 << 2)) > 0; }
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータを取得する。
        /// </summary>
        /// <returns>データ書き込みセクションのバイトデータ</returns>
        public override byte[] GetDataSection()
        {
            byte[] data = new byte[this.ParameterSize];

            data[0] = (byte)this.DataType;
            data[1] = this.DataBlockNo;
            // A new array is already zero, but the loop writes bytes 2 to 9 explicitly, so
            // ParameterSize must be at least 10.
            for (int i = 2; i < 10; ++i)
            {
                data[i] = 0;
            }

            return data;
        }

        /// <summary>
        /// データ書き込みセクションのバイトデータから値を取得する。
        /// </summary>
        /// <param name="data">データ書き込みセクションのバイトデータ</param>
        /// <returns>書き込み処理の成否</returns>
        public override bool SetDataSection(byte[] data)
        {
            // Bytes 0 and 1 are skipped, and the type byte at 2 is read only to advance; decoding
            // follows the requested DataType, not the echoed byte.
            int offset = 2;

            // データ種類
            _ = data[offset++];

            // DataNum comes from the two bytes at indexes 3 and 4, and seven more bytes are
            // skipped, so samples start at index 12.
            this.DataNum = BitConverter.ToUInt16(data, offset);
            offset += 2;
            offset += 7;
            // The arrays are new on every call, so those not filled for the current type read as
            // zero.
            this.ResultDoubleData = new double[DataNumPerBlock];
            this.ResultData = new int[DataNumPerBlock];
            this.ResultShortData = new short[40];
            switch (this.DataType)
            {
            case FftDataType.Gain1:
            case FftDataType.Gain2:
            case FftDataType.Phase1:
            case FftDataType.Phase2:
            case FftDataType.TuningGain:
            case FftDataType.TuningPhase:
                // 64 four-byte floats span indexes 12 to 267, so the reply needs 268 bytes.
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    this.ResultDoubleData[i] = BitConverter.ToSingle(data, offset + i * 4);
                }

                break;
            case FftDataType.TuningFrequency:
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    // Rounds to two decimals with halves away from zero, so 0.125 becomes 0.13
                    // rather than 0.12.
                    this.ResultDoubleData[i] = Math.Round(BitConverter.ToSingle(data, offset + i * 4), 2, MidpointRounding.AwayFromZero);
                }

                break;
            case FftDataType.DataNo:
                for (int i = 0; i < this.ResultShortData.Length; ++i)
                {
                    this.ResultShortData[i] = BitConverter.ToInt16(data, offset + (i * 2));
                }

                // 40 shorts take 80 bytes (12 to 91) and 44 floats take 176 more (92 to 267), the
                // same 256 bytes as 64 four-byte values.
                offset += 2 * 40;
                for (int i = 0; i < 44; ++i)
                {
                    this.ResultDoubleData[i] = BitConverter.ToSingle(data, offset + i * 4);
                }

                break;
            default:
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    this.ResultData[i] = BitConverter.ToInt32(data, offset + i * 4);
                }

                break;
            }

            return true;
        }

        /// <summary>
        /// モックモードで通信するとき、DLL 処理でなくここでソフトからの応答を作成する。
        /// </summary>
        /// <param name="productNo">計算モデルのシリアルを取得するためのプロダクトナンバー</param>
        /// <param name="serialNo">計算モデルのシリアルを取得するためのシリアルナンバー</param>
        /// <returns>読み込んだ応答データ</returns>
        public override byte[] DummyResponse(string productNo, string serialNo)
        {
            // Results are reset first, so a missing device or a rejected request leaves zeroed
            // arrays, and ErrorResultCode reflects only this call.
            this.ErrorResultCode = 0;
            this.ResultData = new int[DataNumPerBlock];
            this.ResultDoubleData = new double[DataNumPerBlock];
            this.ResultShortData = new short[40];
            Device device = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (device == null)
            {
                return null;
            }

            int itemCount;
            switch (this.DataType)
            {
            case FftDataType.Gain1:
            case FftDataType.Gain2:
            case FftDataType.Phase1:
            case FftDataType.Phase2:
                // itemCount is the total for the type. For example, 512 × 4 = 2048 items
                // gives 32 valid blocks (0 to 31).
                itemCount = 512 * 4;
                break;
            case FftDataType.TuningFrequency:
            case FftDataType.TuningGain:
            case FftDataType.TuningPhase:
                // 589 × 4 = 2356 items, and integer division gives 2356 / 64 = 36 whole blocks (0
                // to 35). DataNo allows only block 0, and other types allow 64 blocks.
                itemCount = 589 * 4;
                break;
            case FftDataType.DataNo:
                itemCount = DataNumPerBlock;
                break;
            default:
                itemCount = 1024 * 4;
                break;
            }

            // An undefined type, or a block number at or beyond itemCount / 64, gives error 136.
            if (!Enum.IsDefined(typeof(FftDataType), this.DataType)
                || this.DataBlockNo >= itemCount / DataNumPerBlock)
            {
                // ブロック番号不正
                this.ErrorResultCode = 136;
            }
            else if ((byte)this.DataType == 0 && this.DataBlockNo == 0)
            {
                // The first type-0, block-0 request stores the time and fails with 129, and
                // retries within five seconds also fail. A retry after that succeeds and leaves
                // the stored time in place, so later identical requests succeed at once.
                if (!device.ReadFFTDataTime.HasValue)
                {
                    device.ReadFFTDataTime = DateTime.Now;
                    this.ErrorResultCode = 129;
                }
                else if ((DateTime.Now - device.ReadFFTDataTime.Value).TotalSeconds < 5)
                {
                    // 停止中でないとき。
                    this.ErrorResultCode = 129;
                }
            }
            else
            {
                // Any other accepted request clears the stored time, so the next type-0, block-0
                // request starts the five-second wait again.
                device.ReadFFTDataTime = null;
            }

            if (this.ErrorResultCode != 0)
            {
                this.DataNum = 0;
                return null;
            }

            // DataNum gets the total item count for the type, such as 2048 for gains, not the 64
            // entries of this block.
            this.DataNum = itemCount;
            switch (this.DataType)
            {
            case FftDataType.Gain1:
            case FftDataType.Gain2:
            case FftDataType.Phase1:
            case FftDataType.Phase2:
            case FftDataType.TuningGain:
            case FftDataType.TuningPhase:
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    // Multiplication binds before the sum, so block 2 yields -128 up to -65,
                    // rising by one per entry.
                    this.ResultDoubleData[i] = -1 * this.DataBlockNo * DataNumPerBlock + i;
                }

                break;
            case FftDataType.DataNo:
                for (int i = 0; i < this.ResultShortData.Length; ++i)
                {
                    // Only block 0 reaches here for DataNo, so the shorts are 0 to 39 and the
                    // floats below are 0 to 43.
                    this.ResultShortData[i] = (short)((this.DataBlockNo * DataNumPerBlock) + i);
                }

                for (int i = 0; i < 44; ++i)
                {
                    this.ResultDoubleData[i] = i;
                }

                break;
            case FftDataType.TuningFrequency:
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    // Values step by 0.9765625 per overall entry index, so block 1 starts at 64 ×
                    // 0.9765625 = 62.5.
                    this.ResultDoubleData[i] = Math.Round((this.DataBlockNo * DataNumPerBlock + i) * 0.9765625, 2, MidpointRounding.AwayFromZero);
                }

                break;
            default:
                for (int i = 0; i < DataNumPerBlock; ++i)
                {
                    this.ResultData[i] = (this.DataBlockNo * DataNumPerBlock) + i;
                }

                break;
            }

            // Results live in the properties, so null is returned on every path.
            return null;
        }
    }
}
