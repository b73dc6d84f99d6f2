/*
 * Declares sequential-layout C# copies of the Win32 RECT and MONITORINFO structures so native
 * calls can read and fill them; MONITORINFO nests two RECTs and presets its own size field.
 */
namespace SampleProject.Drivers
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Win32 の構造体（NativeMethods が使うもの）
    /// </summary>
    internal static class Native
    {
        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        /// <summary>モニタの情報（GetMonitorInfo が書き込む）</summary>
        [StructLayout(LayoutKind.Sequential)]
        public class MONITORINFO
        {
            /// <summary>
            /// Preset to the marshaled size, which GetMonitorInfo checks on input.
            /// </summary>
            public int cbSize = Marshal.SizeOf(typeof(MONITORINFO));
            public RECT rcMonitor = new RECT();
            public RECT rcWork = new RECT();
            public int dwFlags = 0;
        }
    }
}
