/*
 * Declares the Win32 and vendor USB entry points the drivers call through P/Invoke: the PTUDL
 * functions for USB-BP amplifiers, and the kernel32 file and serial-port calls that the USB-CDC
 * connector uses with its own DCB, timeout and flag types. Each entry is only a declaration, and
 * callers own every handle and buffer they pass in.
 */
namespace SampleProject.Drivers
{
    using System;
    using System.Runtime.InteropServices;
    using System.Text;
    using System.Threading;

    internal static class NativeMethods
    {
        #region ----- USB-BP -----
        /// <summary>
        /// Returns its status as a uint; on success hAmp receives the handle that the Disconnect,
        /// SetTimeout and send/receive calls below take.
        /// </summary>
        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint 
        PTUDL_Connect(byte ampNo, ref IntPtr hAmp);

        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint
        PTUDL_Disconnect(IntPtr hAmp);

        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint
        PTUDL_SetTimeout(IntPtr hAmp, UInt32 timeOut);

        /// <summary>
        /// Buffers are raw pointers, so the caller must place send and receive data in unmanaged
        /// memory that stays valid for the whole call; sizes are UInt16, capping each transfer at
        /// 65535 bytes.
        /// </summary>
        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint
        PTUDL_SndCmdAndRcvRsp(IntPtr hAmp, UInt16 sndSize,
            IntPtr sndData, UInt16 rcvSize, IntPtr rcvData); 
        #endregion

        /// <summary>
        /// MonitorFromWindow supplies the monitor handle that GetMonitorInfo reads into the given
        /// MONITORINFO.
        /// </summary>
        [DllImport("user32")]
        internal static extern bool GetMonitorInfo(IntPtr hMonitor, Native.MONITORINFO lpmi);

        [DllImport("user32")]
        internal static extern IntPtr MonitorFromWindow(IntPtr handle, Int32 flags);

        [DllImport("kernel32.dll")]
        internal static extern bool WriteFile(IntPtr hFile, byte[] lpBuffer,
           uint nNumberOfBytesToWrite,
           out uint lpNumberOfBytesWritten,
           [In] ref NativeOverlapped arglpOverlapped);

        [DllImport("kernel32.dll", SetLastError = true)]
        internal static extern bool ReadFile(IntPtr hFile,
           [Out] byte[] lpBuffer,
           uint nNumberOfBytesToRead,
           out uint lpNumberOfBytesRead,
           [In] ref NativeOverlapped arglpOverlapped);

        #region ----- USB-CDC -----
        /// <summary>
        /// Comm settings are marshalled by ref, so a TDCB filled by GetCommState can be changed and
        /// written back with SetCommState.
        /// </summary>
        [DllImport(@"kernel32.dll", SetLastError = true)]
        internal static extern bool SetCommTimeouts(IntPtr hFile,
            [In] ref CdcConnector.TCOMMTIMEOUTS lpCommTimeouts);

        [DllImport(@"kernel32.dll")]
        internal static extern bool GetCommState(IntPtr hFile,
            ref CdcConnector.TDCB lpDCB);

        [DllImport(@"kernel32.dll")]
        internal static extern bool SetCommState(IntPtr hFile,
            [In] ref CdcConnector.TDCB lpDCB);

        [DllImport(@"kernel32.dll", SetLastError = true)]
        internal static extern bool CloseHandle(IntPtr handle);

        /// <summary>
        /// Opens the port by name; on failure Win32 returns the invalid handle value (-1) instead
        /// of throwing, and a valid handle must later be passed to CloseHandle.
        /// </summary>
        [DllImport(@"kernel32.dll", CharSet = CharSet.Unicode, SetLastError = true)]
        internal static extern IntPtr CreateFile(
            // ファイル名
            string lpFileName,
            // アクセスタイプ（GENERIC_READ, GENERIC_WRITE）
            CdcConnector.EFileAccess dwDesiredAccess,
            // 共有タイプ
            CdcConnector.EFileShare dwShareMode,
            // セキュリティ記述子
            IntPtr lpSecurityAttributes,
            // 作成方法（CREATE_NEW, CREATE_ALWAYS, OPEN_EXISTING）
            CdcConnector.ECreationDisposition dwCreationDisposition,
            // ファイル属性
            CdcConnector.EFileAttributes dwFlagsAndAttributes,
            // テンプレートファイルのハンドル
            IntPtr hTemplateFile);

        [DllImport(@"kernel32.dll")]
        internal static extern uint GetLastError();

        /// <summary>
        /// nSize is the StringBuilder capacity in characters, because the import is Unicode.
        /// </summary>
        [DllImport(@"kernel32.dll", CharSet = CharSet.Unicode)]
        internal static extern uint FormatMessage(
            // Source and processing options
            UInt32 dwFlags,
            // Message source
            IntPtr lpSource,
            // Requested message identifier
            UInt32 dwMessageId,
            // Language identifier for requested message
            UInt32 dwLanguageId,
            // Pointer to message buffer
            StringBuilder lpBuffer,
            // Maximum size of message buffer
            Int32 nSize,
            // Array of message inserts
            IntPtr arguments);

        [DllImport(@"kernel32.dll")]
        internal static extern bool PurgeComm(
            // ファイルのハンドル
            IntPtr hFile,
            // キャンセルするオペレーション
            CdcConnector.PurgeFlg dwFlags);
        #endregion
    }
}
