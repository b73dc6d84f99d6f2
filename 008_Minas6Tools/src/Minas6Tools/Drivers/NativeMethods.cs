using System;
using System.Runtime.InteropServices;

namespace Minas6Tools.Drivers
{
    /// <summary>
    /// USB driver (PTUsbDrvIF.dll) entry points. Each returns the driver's status code: 0 is OK,
    /// 0xE0000004 means the drive is already connected elsewhere.
    /// </summary>
    internal static class NativeMethods
    {
        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint PTUDL_Connect(byte ampNo, ref IntPtr hAmp);

        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint PTUDL_Disconnect(IntPtr hAmp);

        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint PTUDL_SetTimeout(IntPtr hAmp, UInt32 timeOut);

        [DllImport(@"PTUsbDrvIF.dll", CharSet = CharSet.Auto)]
        internal static extern uint PTUDL_SndCmdAndRcvRsp(IntPtr hAmp, UInt16 sndSize, IntPtr sndData, UInt16 rcvSize, IntPtr rcvData);
    }
}
