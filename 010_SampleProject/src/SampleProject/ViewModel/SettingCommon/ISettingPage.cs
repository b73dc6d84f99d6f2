using System;

namespace SampleProject.ViewModel.SettingCommon
{
    /// <summary>
    /// 比較モード
    /// What a page compares its values against: another column, the default values, or the default
    /// values of the typical model.
    /// </summary>
    public enum ComparisonMode
    {
        None,
        Column,             // 他列のパラメータとの比較
        DefaultValue,       // 出荷時との比較
        /// <summary>
        /// Factory-default comparison that pairs with the TypicalModel comparison types.
        /// </summary>
        DefaultValueOfTypicalValue,     // 出荷時との比較
    }

    /// <summary>
    /// 比較のタイプ
    /// Each comparison target has a plain form and a filtered form, so a caller chooses both the
    /// target and whether to apply the filter.
    /// </summary>
    public enum ComparisonType
    {
        /// <summary>
        /// Every mode except None appears here twice, once plain and once WithFilter.
        /// 比較なし
        /// </summary>
        None,
        /// <summary>
        /// 全体と列間パラメータの比較
        /// </summary>
        DiffOtherColumnParameter,
        /// <summary>
        /// 全体と列間パラメータの比較、フィルター適用
        /// </summary>
        DiffOtherColumnParameterWithFilter,
        /// <summary>
        /// 全体とモデル適合パラメータの比較
        /// </summary>
        DiffFactoryDefaultValue,
        /// <summary>
        /// 全体とモデル適合パラメータの比較、フィルター適用
        /// </summary>
        DiffFactoryDefaultValueWithFilter,
        /// <summary>
        /// 全体と代表値パラメータの比較
        /// </summary>
        DiffFactoryDefaultValueOfTypicalModel,
        /// <summary>
        /// 全体と代表値パラメータの比較、フィルター適用
        /// </summary>
        DiffFactoryDefaultValueWithFilterOfTypicalModel,
    }

    /// <summary>
    /// Shared contract for setting pages, covering search, hex input, setting checks and
    /// post-render work.
    /// 文字列検索・16進数表示切替を行うための対象ページ内でのインターフェース
    /// </summary>
    public interface ISettingPage
    {
        /// <summary>
        /// Pageのデータコンテキストを更新したときのイベント
        /// ページ内の他の箇所で虫眼鏡ボタンによる更新が行われた場合に発生する
        /// </summary>
        event EventHandler UpdatePageDataContextChangedHandler;

        /// <summary>
        /// 検索をサポートしているかどうか
        /// Read-only here, so callers cannot switch search on or off through this interface.
        /// </summary>
        bool IsEnableSearch { get; }
        /// <summary>
        /// 検索語
        /// 検索文字列
        /// </summary>
        string SearchWord { get; set; }

        /// <summary>
        /// 16進数入力モードか
        /// 16進数表示をサポートしているかどうか
        /// </summary>
        bool IsHexInputMode { get; set; }

        /// <summary>
        /// 検索語を更新する
        /// 検索文字がヘッダに表示されている。変更されたら呼び出す。<br/>
        /// 虫眼鏡ボタンクリック時や新しいページが開かれたときはエラーを表示したくないため<br/>
        /// 検索に失敗したときはエラーを表示する
        /// </summary>
        void UpdateSearchWord(string searchWord);

        /// <summary>
        /// 設定値チェック処理
        /// Lets the page report whether its current settings pass its checks.
        /// </summary>
        bool CheckSetting();
        /// <summary>
        /// ページ表示切替時(ParameterDataGridの設定が終わった後)に呼び出されるレンダリング後の処理
        /// パラメータレイアウトの関係で、ParameterDataGridの内部的な処理が終わった後に処理したいものを書く
        /// Called once the page content has been rendered, so work needing the visual tree can run
        /// here.
        /// </summary>
        void ContentRendered();
    }
}
