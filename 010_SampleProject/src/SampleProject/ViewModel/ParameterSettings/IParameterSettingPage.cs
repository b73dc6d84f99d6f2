using SampleProject.Model.ParameterSettings;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// Contract for parameter pages that keep favourites. InitParameterDataGridItems reloads the
    /// favourites and SaveFavorite stores them.
    /// Contract for a parameter settings page holding a parameter grid with favourites and an
    /// out-of-range option.
    /// </summary>
    public interface IParameterSettingPage
    {
        /// <summary>
        /// Turns flagging of out-of-range values on or off.
        /// </summary>
        bool EnableOutOfRange { get; set; }
        /// <summary>
        /// お気に入りの項目を更新する
        /// </summary>
        void InitParameterDataGridItems();

        /// <summary>
        /// お気に入りの項目を保存処理する
        /// </summary>
        void SaveFavorite();

    }

    /// <summary>
    /// プログラム電卓キーパッドサポートクラスのインターフェース
    /// Link between a parameter grid and the programmer keypad, exposing the parameter selected in
    /// the numeric box.
    /// </summary>
    internal interface IProgrammerKeypad
    {
        /// <summary>
        /// プログラム電卓対象の選択中のパラメータ
        /// </summary>
        Parameter NumericBoxSelectedParameter { get; set; }
        /// <summary>
        /// プログラム専卓有効を取得する
        /// </summary>
        bool GetProgrammerKeypadEnabed();
    }
}
