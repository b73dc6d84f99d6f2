namespace SampleProject.Properties {
    /// <summary>
    ///   ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    public class FontIcon {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal FontIcon() {
        }
        
        /// <summary>
        ///   このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("SampleProject.Properties.FontIcon", typeof(FontIcon).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   このリソース型を使用して、すべての文字列リソースの現在のスレッドの CurrentUICulture
        ///   プロパティをオーバーライドします。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25CF BLACK CIRCLE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackCircle {
            get {
                return ResourceManager.GetString("BlackCircle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25C6 BLACK DIAMOND&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackDiamond {
            get {
                return ResourceManager.GetString("BlackDiamond", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25BC BLACK DOWN-POINTING TRIANGLE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackDownwardTriangle {
            get {
                return ResourceManager.GetString("BlackDownwardTriangle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25C0 BLACK LEFT-POINTING TRIANGLE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackLeftTriangle {
            get {
                return ResourceManager.GetString("BlackLeftTriangle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25B6 BLACK RIGHT-POINTING TRIANGLE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackRightTriangle {
            get {
                return ResourceManager.GetString("BlackRightTriangle", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+25A0 BLACK SQUARE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string BlackSquare {
            get {
                return ResourceManager.GetString("BlackSquare", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2193 DOWNWARDS ARROW&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string DownArrow {
            get {
                return ResourceManager.GetString("DownArrow", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2921 NORTH WEST AND SOUTH EAST ARROW&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string FromTo {
            get {
                return ResourceManager.GetString("FromTo", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2665 BLACK HEART SUIT&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string Heart {
            get {
                return ResourceManager.GetString("Heart", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2796 HEAVY MINUS SIGN&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string Minus {
            get {
                return ResourceManager.GetString("Minus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+00D8 LATIN CAPITAL LETTER O WITH STROKE&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string NoData {
            get {
                return ResourceManager.GetString("NoData", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2795 HEAVY PLUS SIGN&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string Plus {
            get {
                return ResourceManager.GetString("Plus", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+003F QUESTION MARK&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string Question {
            get {
                return ResourceManager.GetString("Question", resourceCulture);
            }
        }
        
        /// <summary>
        ///   &apos;&apos;U+2191 UPWARDS ARROW&apos;&apos; と似ている文字列を検索します。
        /// </summary>
        public static string UpArrow {
            get {
                return ResourceManager.GetString("UpArrow", resourceCulture);
            }
        }
    }
}
