using System.Globalization;
using System.Reflection;
using System.Resources;

namespace SampleProject.Utility
{
    /// <summary>
    ///     Always returning debug strings
    /// </summary>
    public class DebugResourceManager : ResourceManager
    {
        /// <summary>
        ///     コンストラクタ
        /// </summary>
        /// <param name="baseName">リソースファイル名</param>
        /// <param name="assembly">アセンブリ</param>
        public DebugResourceManager(string baseName, Assembly assembly)
            : base(baseName, assembly)
        {
        }

        /// <summary>
        ///     リソース文字列の取得
        /// </summary>
        /// <param name="name">リソース名</param>
        /// <param name="culture">クラチャ</param>
        /// <returns>リソース</returns>
        public override string GetString(string name, CultureInfo culture)
        {
            // Returns the key followed by a marker for every lookup, so any text not taken from
            // resources stands out on screen.
            return name + " ----------------------------------------";
        }
    }
}
