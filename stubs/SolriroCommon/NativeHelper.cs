// Stand-in for SolriroCommon.Utilities.Helpers.NativeHelper (the maker's library, not available
// here): the user32 call that SolveRex's title bar uses to send system commands to its window.
using System;
using System.Runtime.InteropServices;

namespace SolriroCommon.Utilities.Helpers
{
    public static class NativeHelper
    {
        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wParam, IntPtr lParam);
    }
}
