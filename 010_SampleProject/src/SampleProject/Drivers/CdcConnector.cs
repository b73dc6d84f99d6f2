/*
 * Wraps one SerialPort for a USB virtual COM port. Open checks the settings, then retries creating
 * and opening the port. Read collects a requested number of bytes under two timeouts, Write sends
 * a whole buffer, and Close and Dispose release the port. Read, Write and ComPurge first check
 * that the port is open. Each method turns the exception types it lists into false, or into a
 * short or empty array.
 */
namespace SampleProject.Drivers
{
    using System;
    using System.IO.Ports;
    using SampleProject.Types.Enums;

    /// <summary>
    /// USB仮想COMポート（CDC）の接続。ポートの読み書きは System.IO.Ports.SerialPort に任せる。
    /// Win32 の定義（NativeMethods が使う型）もここに置く。
    /// </summary>
    public class CdcConnector : IDisposable
    {
        /// <summary>
        /// Number of extra tries after the first one in Open.
        /// </summary>
        private readonly uint retryCount;
        /// <summary>
        /// Per-chunk timeout in ms used after the first chunk of a Read; 0 keeps the total timeout
        /// for every chunk.
        /// </summary>
        private readonly int readIntervalTimeout;
        /// <summary>
        /// Timeout in ms for the first chunk of each Read and for every write.
        /// </summary>
        private readonly int readTotalTimeout;
        private SerialPort port;

        /// <summary>
        /// リトライ回数、読込み間隔のタイムアウト(ms)、読込み全体のタイムアウト(ms)を指定して作成する
        /// </summary>
        public CdcConnector(uint retryCount, int readIntervalTimeout, int readTotalTimeout)
        {
            this.retryCount = retryCount;
            this.readIntervalTimeout = readIntervalTimeout;
            this.readTotalTimeout = readTotalTimeout;
        }

        #region Win32 の型
        [Flags]
        public enum EFileAccess : uint
        {
            GenericRead = 0x80000000,
            GenericWrite = 0x40000000,
        }

        [Flags]
        public enum EFileShare : uint
        {
            None = 0x00000000,
            Read = 0x00000001,
            Write = 0x00000002,
        }

        public enum ECreationDisposition : uint
        {
            OpenExisting = 3,
        }

        [Flags]
        public enum EFileAttributes : uint
        {
            Normal = 0x00000080,
            Overlapped = 0x40000000,
        }

        [Flags]
        public enum PurgeFlg : uint
        {
            PURGE_TXABORT = 0x0001,
            PURGE_RXABORT = 0x0002,
            PURGE_TXCLEAR = 0x0004,
            PURGE_RXCLEAR = 0x0008,
        }

        /// <summary>
        /// Field order follows the Win32 COMMTIMEOUTS structure; a C# struct is laid out
        /// sequentially by default, so the order matters whenever it is marshalled.
        /// </summary>
        public struct TCOMMTIMEOUTS
        {
            public uint ReadIntervalTimeout;
            public uint ReadTotalTimeoutMultiplier;
            public uint ReadTotalTimeoutConstant;
            public uint WriteTotalTimeoutMultiplier;
            public uint WriteTotalTimeoutConstant;
        }

        /// <summary>
        /// Field order follows the Win32 DCB structure, with its bit fields packed into Flags.
        /// </summary>
        public struct TDCB
        {
            public uint DCBlength;
            public uint BaudRate;
            public uint Flags;
            public ushort wReserved;
            public ushort XonLim;
            public ushort XoffLim;
            public byte ByteSize;
            public byte Parity;
            public byte StopBits;
            public sbyte XonChar;
            public sbyte XoffChar;
            public sbyte ErrorChar;
            public sbyte EofChar;
            public sbyte EvtChar;
            public ushort wReserved1;
        }
        #endregion

        /// <summary>ポートが開いているか</summary>
        public bool IsOpen => this.port?.IsOpen ?? false;

        /// <summary>ポートを開く</summary>
        public bool Open(string portName, Baudrates baudrate, DataBits dataBits, ParityBits parity, Types.Enums.StopBits stopBits)
        {
            // Any unsupported setting fails before a port is created.
            if (baudrate == Baudrates.Unuspported || dataBits == DataBits.Unuspported || parity == ParityBits.Unuspported || stopBits == Types.Enums.StopBits.Unuspported)
            {
                return false;
            }

            // Runs retryCount + 1 times: with 2, the port is tried three times before Open returns
            // false.
            for (int i = 0; i <= this.retryCount; i++)
            {
                try
                {
                    // Closing first drops the port from an earlier try or connection, so only one
                    // SerialPort is held.
                    this.Close();
                    // Baud rate, parity and data bits pass through as the enums' numeric values,
                    // so ParityBits must number its members like System.IO.Ports.Parity. Any
                    // stop-bit value except Two becomes One.
                    this.port = new SerialPort(portName, (int)baudrate, (Parity)(int)parity, (int)dataBits, stopBits == Types.Enums.StopBits.Two ? System.IO.Ports.StopBits.Two : System.IO.Ports.StopBits.One)
                    {
                        ReadTimeout = this.readTotalTimeout,
                        WriteTimeout = this.readTotalTimeout,
                    };
                    this.port.Open();
                    return true;
                }
                catch (Exception ex) when (ex is UnauthorizedAccessException || ex is System.IO.IOException || ex is ArgumentException || ex is InvalidOperationException)
                {
                    // A failed try leaves no port, so IsOpen stays false until a try succeeds.
                    this.port = null;
                }
            }

            return false;
        }

        /// <summary>ポートを閉じる</summary>
        public bool Close()
        {
            if (this.port == null)
            {
                return true;
            }

            // The port is set to null in every case, so after Close, IsOpen is false even when
            // closing threw.
            try
            {
                this.port.Close();
                return true;
            }
            catch (System.IO.IOException)
            {
                return false;
            }
            finally
            {
                this.port = null;
            }
        }

        /// <summary>送受信のバッファを捨てる</summary>
        public void ComPurge()
        {
            // Does nothing on a closed port.
            if (this.IsOpen)
            {
                this.port.DiscardInBuffer();
                this.port.DiscardOutBuffer();
            }
        }

        /// <summary>データを書く</summary>
        public bool Write(byte[] data)
        {
            if (!this.IsOpen)
            {
                return false;
            }

            try
            {
                this.port.Write(data, 0, data.Length);
                return true;
            }
            catch (Exception ex) when (ex is TimeoutException || ex is System.IO.IOException || ex is InvalidOperationException)
            {
                return false;
            }
        }

        /// <summary>指定したバイト数を読む（タイムアウトすれば読めた分だけ）</summary>
        public byte[] Read(int size)
        {
            var buffer = new byte[size];
            var count = 0;
            if (!this.IsOpen)
            {
                return new byte[0];
            }

            try
            {
                while (count < size)
                {
                    count += this.port.Read(buffer, count, size - count);
                    // After each chunk the timeout becomes the interval timeout times ten: an
                    // interval of 5 gives 50 ms for every following chunk, while 0 keeps
                    // readTotalTimeout.
                    this.port.ReadTimeout = this.readIntervalTimeout > 0 ? Math.Max(this.readIntervalTimeout, 1) * 10 : this.readTotalTimeout;
                }
            }
            catch (Exception ex) when (ex is TimeoutException || ex is System.IO.IOException || ex is InvalidOperationException)
            {
            }
            finally
            {
                // Restores the total timeout for the next Read, whether the loop finished or timed
                // out.
                if (this.port != null)
                {
                    this.port.ReadTimeout = this.readTotalTimeout;
                }
            }

            // A timeout or error keeps what already arrived: asking for 10 bytes and receiving 4
            // gives a 4-byte array, and a closed port gives an empty one.
            if (count < size)
            {
                Array.Resize(ref buffer, count);
            }

            return buffer;
        }

        public void Dispose()
        {
            this.Close();
        }
    }
}
