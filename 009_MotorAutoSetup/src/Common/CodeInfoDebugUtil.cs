/*
 * Debug-output helpers that name the caller: its class from the stack frame one level up, its
 * method from the compiler-supplied caller name.
 */
using System.Diagnostics;
using System.Runtime.CompilerServices;

namespace MotorAutoSetup
{
    /// <summary>
    /// デバッグ出力用: 呼び出し元のクラス名とメソッド名
    /// </summary>
    public static class CodeInfoDebugUtil
    {
        /// <summary>
        /// NoInlining keeps this method's own frame on the stack, so frame 1 is really the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static string GetCurrentClass()
        {
            return new StackFrame(1).GetMethod()?.DeclaringType?.Name;
        }

        public static string GetCurrentMethod([CallerMemberName] string name = null)
        {
            return name;
        }
    }
}
