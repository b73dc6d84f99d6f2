namespace SampleProject.Model.Language
{
    /// <summary>
    /// LCIDの型
    /// </summary>
    public enum LCIDTypes : int
    {
        /// <summary>[LCIDEx:1041]日本語</summary>
        Ja_JP = 0x0411,

        /// <summary>[LCIDEx:1033]米語</summary>
        En_US = 0x0409,

        /// <summary>[LCIDEx:2052]簡体字</summary>
        Zh_CN = 0x0804,

        /// <summary>[LCIDEx:3076]繁体字（香港）</summary>
        Zh_HK = 0x0c04,

        /// <summary>[LCIDEx:4100]中文　（シンガポール）</summary>
        Zh_SG = 0x1004,

        /// <summary>[LCIDEx:1028]繁体字（台湾）</summary>
        Zh_TW = 0x0404,

        /// <summary>[LCIDEx:5124] 繁体字（マカオ）</summary>
        Zh_MO = 0x1404,

        /// <summary>[LCIDEx:1042]韓国語</summary>
        Ko_KR = 0x0412,
    }
}
