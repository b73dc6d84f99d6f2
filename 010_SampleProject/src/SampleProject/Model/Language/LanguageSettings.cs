/*
 * Chooses and installs the UI culture, and reads culture-specific values from objects by adding a
 * language suffix to a property name. SetupCulture takes the culture from settings or from the
 * current culture, stores the choice and sets it as the thread default. GetEntityCulturizeValue
 * then reads that default to pick the suffix. LanguageChange only saves a new id.
 */
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using System.Globalization;
using System.Reflection;

namespace SampleProject.Model.Language
{
    /// <summary>
    /// 言語設定クラス
    /// </summary>
    public class LanguageSettings
    {
        /// <summary>
        /// 指定項目の言語文字列取得
        /// </summary>
        /// <param name="entity">指定したいパラメータ名</param>
        /// <param name="name">言語接尾のないプロパティ名</param>
        public static object GetEntityCulturizeValue(object entity, string name)
        {
            string langJp = string.Empty;

            // Uses the stored language id only when no default thread culture has been set yet,
            // for example before SetupCulture runs.
            var lcid = CultureInfo.DefaultThreadCurrentCulture?.LCID ?? AppSettings.Instance.Language;

            // Several Chinese LCIDs share the ZH suffix. Any id not listed here, including 1033,
            // gets EN.
            switch (lcid)
            {
                case 1041:
                    langJp = "JA";
                    break;
                case 1028:
                case 2052:
                case 3076:
                case 4100:
                case 5124:
                    langJp = "ZH";
                    break;
                case 1042:
                    langJp = "KO";
                    break;
                default:
                    langJp = "EN";
                    break;
            }
            // For name "Message" and LCID 1041, this looks up a public instance property named
            // "MessageJA". A missing property gives null instead of throwing.
            System.Reflection.PropertyInfo prop = entity.GetType().GetProperty(name + langJp);

            if (prop != null)
            {
                return prop.GetValue(entity);
            }
            else
            {
                return null;
            }
        }

        /// <summary> カルチャ出力 </summary>
        public static void SetupCulture()
        {
            CultureInfo culture = CultureInfo.CurrentCulture;
            // A negative stored language means automatic selection. The chosen LCID is written
            // back, so later calls take the else branch.
            if (AppSettings.Instance.Language < 0)
            {
                // 自動対応する言語のリスト (MUI考慮不要。日本語、中国語、英語のみ)
                switch (culture.LCID)
                {
                    case 1028:
                    case 2052:
                    case 3076:
                    case 4100:
                    case 5124:
                        culture = new CultureInfo("zh-CN"); // 再生成
                        break;
                    case 1033:
                    case 1041: // 一応ここで変換無しで使用できないか試してみる
                    case 1042: // 同上
                        break;
                    default:
                        culture = new CultureInfo("en-US"); // 再生成
                        break;
                }
                AppSettings.Instance.Language = culture.LCID;
            }
            else
            {
                culture = new CultureInfo(AppSettings.Instance.Language);
            }
            // Both default thread cultures and the resource culture get the same value, so new
            // threads and resource lookups agree.
            CultureInfo.DefaultThreadCurrentCulture = culture;
            CultureInfo.DefaultThreadCurrentUICulture = culture;
            Properties.Resources.Culture = culture;
        }

        /// <summary>
        /// 言語切替
        /// </summary>
        /// <param name="lcid">言語ID</param>
        public static void LanguageChange(int lcid)
        {
            //テキスト切り替え
            AppSettings.Instance.Language = lcid;
            // Only saves the id. The cultures installed by SetupCulture are not changed here.
            AppSettings.Instance.Save();
            return;
        }
    }
}
