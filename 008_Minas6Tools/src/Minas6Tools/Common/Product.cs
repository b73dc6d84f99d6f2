using System.Text.RegularExpressions;

namespace Minas6Tools.Common
{
    /// <summary>
    /// A drive series: its name, the pattern its model names match, and what gantry control it
    /// supports.
    /// </summary>
    public class Product
    {
        /// <summary>ガントリー制御の有効範囲</summary>
        public enum GantryType
        {
            Invalid,
            TorqueValid,
            PositionValid,
            TorquePositiobValid,
            // The gantry window reads the same values under these names.
            DualTorque = TorqueValid,
            DualPosition = PositionValid,
            MixedModel = TorquePositiobValid,
        }

        /// <summary>シリーズ名</summary>
        public string Name { get; set; }

        /// <summary>型式にマッチする正規表現</summary>
        public string RegexString { get; set; }

        /// <summary>ガントリー制御可能か</summary>
        public bool GantrySupport { get; set; }

        public GantryType GantryValidType { get; set; } = GantryType.Invalid;

        /// <summary>
        /// 型式がこの製品のものか
        /// </summary>
        public bool IsMatch(string model)
        {
            return Regex.IsMatch(model, RegexString);
        }
    }
}
