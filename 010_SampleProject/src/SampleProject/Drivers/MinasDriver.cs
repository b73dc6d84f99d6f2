/*
 * Drives one MINAS servo amplifier through the native PTUDL calls in NativeMethods. Open connects
 * with a bounded retry loop, keeps the returned native handle as a long and sets the link timeout.
 * SendAndReceive rebuilds an IntPtr from that stored handle for each command/response exchange,
 * pinning both buffers for the native call. Close disconnects and clears the handle. IsOpen, AmpNo
 * and ConnectionHandle are the shared state, and Open must succeed before SendAndReceive or Close
 * because both rely on ConnectionHandle.
 */
using System;
using SampleProject.Model.Logs;

namespace SampleProject.Drivers
{
    /// <summary>
    /// MINASシリーズドライバクラス
    /// </summary>
    public class MinasDriver
    {
        /// <summary>
        /// Maximum number of PTUDL_Connect attempts that Open makes before giving up.
        /// </summary>
        public const int RetryCount = 3;
        /// <summary>
        /// Passed unchanged to PTUDL_SetTimeout immediately after a successful connect.
        /// </summary>
        private const uint TimeoutSec = 1000;

        /// <summary>
        /// 通信結果
        /// </summary>
        [Serializable]
        public enum ComUsbResult : uint
        {
            /// <summary>
            /// 正常終了
            /// </summary>
            PTUDL_ER_OK = 0,

            /// <summary>
            /// 引数エラー
            /// </summary>
            PTUDL_ER_BAD_PARAM = 0xE0000001,

            /// <summary>
            /// 指定サーボアンプが見つからないエラー
            /// </summary>
            PTUDL_ER_AXIS_NOT_FOUND = 0xE0000002,

            /// <summary>
            /// 複数の指定サーボアンプが見つかったエラー
            /// </summary>
            PTUDL_ER_AXIS_NOT_UNIQUE = 0xE0000003,

            /// <summary>
            /// すでに接続していたエラー
            /// </summary>
            PTUDL_ER_ALREADY_CONNECTED = 0xE0000004,

            /// <summary>
            /// アンプハンドルエラー
            /// </summary>
            PTUDL_ER_INVALID_AMPHDL = 0xE0000005,

            /// <summary>
            /// 受信データサイズエラー
            /// </summary>
            PTUDL_ER_RCV_SIZE = 0xE0000006,

            /// <summary>
            /// タイムアウトエラー
            /// </summary>
            PTUDL_ER_TIMEOUT = 0xE0000007,

            /// <summary>
            /// 内部エラー
            /// </summary>
            PTUDL_ER_FATAL_INSIDE = 0xE000FFFF,
        }

        /// <summary>
        /// Only records the amplifier number; no native call is made until Open.
        /// </summary>
        public MinasDriver(byte ampNo)
        {
            AmpNo = ampNo;
        }
        public bool IsOpen { get; private set; }
        public byte AmpNo { get; private set; }
        public long ConnectionHandle { get; private set; }
        public bool Open(byte ampNo, out ComUsbResult comUsbResult)
        {
            // Preset so that the early return for an already-open driver reports
            // PTUDL_ER_AXIS_NOT_FOUND rather than leaving the out value unassigned.
            comUsbResult = ComUsbResult.PTUDL_ER_AXIS_NOT_FOUND;
            // A second Open on this instance returns false without calling the native layer, so
            // the existing handle is never overwritten.
            if(IsOpen == true)
            {
                return false;
            }
            uint result = 0;
            IntPtr axis = new IntPtr();
            //USB通信におけるギャップを解消
            for (int i = 0; i < RetryCount; i++)
            {
                // Codes other than OK and ALREADY_CONNECTED fall through to another attempt. After
                // RetryCount failures Open returns false, and comUsbResult holds the code from the
                // last attempt, for example PTUDL_ER_TIMEOUT.
                result = NativeMethods.PTUDL_Connect(ampNo, ref axis);
                comUsbResult = (ComUsbResult)result;
                switch (comUsbResult)
                {
                    case ComUsbResult.PTUDL_ER_OK:
                        // The native handle is stored as a long and turned back into an IntPtr on
                        // every later call.
                        ConnectionHandle = (long)axis;
                        IsOpen = true;
                        AmpNo = ampNo;
                        result = NativeMethods.PTUDL_SetTimeout(new IntPtr(ConnectionHandle), TimeoutSec);
                        return true;
                    // ALREADY_CONNECTED ends the retries at once and leaves IsOpen and
                    // ConnectionHandle unchanged.
                    case ComUsbResult.PTUDL_ER_ALREADY_CONNECTED:
                        return false;
                }

                IsOpen = false;
            }
            return false;
        }
        /// <summary>
        /// Returns true only when PTUDL_Disconnect reports OK. On any other code, or on an
        /// exception, IsOpen and ConnectionHandle keep their values, so the driver still counts as
        /// open.
        /// </summary>
        public bool Close()
        {
            var ret = false;
            try
            {
                var result = NativeMethods.PTUDL_Disconnect(new IntPtr(ConnectionHandle));
                if (result == (uint)ComUsbResult.PTUDL_ER_OK)
                {
                    IsOpen = false;
                    ConnectionHandle = 0;
                    ret = true;
                }
            }
            catch (Exception)
            {
                ret = false;
            }
            return ret;
        }


        public byte[] SendAndReceive(WELVAREX7.CommandBase command, byte[] sendData)
        {
            // The response buffer holds the header plus the payload. A command with 10 data bytes
            // and a 4-byte header gets a 14-byte array, and the same total is passed to the native
            // call as a ushort.
            byte[] recvData = new byte[command.RecieveDataSize + command.HeaderSize];

            // Pinning stops the garbage collector from moving either array while native code reads
            // and writes through the raw addresses.
            var sendHandle = System.Runtime.InteropServices.GCHandle.Alloc(sendData, System.Runtime.InteropServices.GCHandleType.Pinned);
            var recvHandle = System.Runtime.InteropServices.GCHandle.Alloc(recvData, System.Runtime.InteropServices.GCHandleType.Pinned);
            try
            {
                UInt32 result = NativeMethods.PTUDL_SndCmdAndRcvRsp(new IntPtr(ConnectionHandle), command.SendDataSize,
                    sendHandle.AddrOfPinnedObject(), (ushort)(command.RecieveDataSize + command.HeaderSize), recvHandle.AddrOfPinnedObject());
                // The buffer is returned whatever the outcome, so callers must read command.Result
                // to know whether its contents are a valid response.
                if (result == (uint)ComUsbResult.PTUDL_ER_OK)
                {
                    command.Result = WELVAREX7.Enums.CommandResultTypes.OkResponse;
                }
                else
                {
                    command.Result = WELVAREX7.Enums.CommandResultTypes.ErrorResponse;
                }
            }
            catch (Exception ex)
            {
                command.Result = WELVAREX7.Enums.CommandResultTypes.Exception;
                P7Log.Print(P7LogTypes.Exception, ex.Message ?? "", 1);
            }
            finally
            {
                // Releasing both pins in finally keeps them from leaking when the native call
                // throws.
                sendHandle.Free();
                recvHandle.Free();
            }
            return recvData;
        }
    }
}
