using System.Text;

namespace SampleProject.Utility
{
    /// <summary>
    /// 文字列の変換
    /// </summary>
    public static class StringUtility
    {
        /// <summary>
        /// バイト列の ASCII 文字列（最初の NUL まで、前後の空白は除く。空白だけなら空文字）
        /// </summary>
        public static string GetASCIIString(byte[] bytes, int index, int count)
        {
            var text = Encoding.ASCII.GetString(bytes, index, count);
            var nul = text.IndexOf('\0');
            return (nul >= 0 ? text.Substring(0, nul) : text).Trim();
        }
    }
}
