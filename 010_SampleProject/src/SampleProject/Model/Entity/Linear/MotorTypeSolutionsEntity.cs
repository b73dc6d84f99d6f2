using SampleProject.Model.Language;

namespace SampleProject.Model.Entity.Linear
{
    /// <summary>
    /// MotorTypeSolutions情報を保持するエンティティです。
    /// </summary>
    public class MotorTypeSolutionsEntity
    {
        /// <summary>
        /// モータータイプ対処ID を取得または設定します。
        /// </summary>
        public int Id { get; set; }

        /// <summary>
        /// 対処ID を取得または設定します。
        /// </summary>
        public int SolutionId { get; set; }

        /// <summary>
        /// モータタイプ を取得または設定します。
        /// </summary>
        public int MotorType { get; set; }

        /// <summary>
        /// LanguageSettingクラスの現在のカルチャー情報に応じた該当言語別対処詳細 を取得します。
        /// </summary>
        public string SolutionDetail
        {
            // The cast requires the lookup to return a string or null; any other type throws
            // InvalidCastException.
            get
            {
                // nameof(SolutionDetail) is the lookup key, so renaming SolutionDetail changes the
                // key passed in.
                return (string)LanguageSettings.GetEntityCulturizeValue(this, nameof(SolutionDetail));
            }
        }

        /// <summary>
        /// 言語別対処詳細(日本語) を取得または設定します。
        /// </summary>
        public string SolutionDetailJA { get; set; }

        /// <summary>
        /// 言語別対処詳細(英語) を取得または設定します。
        /// </summary>
        public string SolutionDetailEN { get; set; }

        /// <summary>
        /// 言語別対処詳細(簡体字) を取得または設定します。
        /// </summary>
        public string SolutionDetailZH { get; set; }

        /// <summary>
        /// 言語別対処詳細(韓国語) を取得または設定します。
        /// </summary>
        public string SolutionDetailKO { get; set; }
    }
}
