using System;

namespace SampleProject.ViewModel.SettingCommon
{
    /// <summary>
    /// 文字列検索・16進数表示切替を行うための対象ページ内でのインターフェース
    /// </summary>
    public interface ISettingPage
    {

        /// <summary>
        /// ページ内の他の箇所で虫眼鏡ボタンによる更新が行われた場合に発生する
        /// </summary>
        event EventHandler UpdatePageDataContextChangedHandler;

        /// <summary>
        /// 検索をサポートしているかどうか
        /// </summary>
        bool IsEnableSearch { get; }

        /// <summary>
        /// 検索文字列
        /// </summary>
        string SearchWord { get; set; }

        /// <summary>
        /// 16進数表示をサポートしているかどうか
        /// </summary>
        bool IsHexInputMode { get; set; }

        /// <summary>
        /// 検索文字がヘッダに表示されている。変更されたら呼び出す。<br/>
        /// 虫眼鏡ボタンクリック時や新しいページが開かれたときはエラーを表示したくないため<br/>
        /// 検索に失敗したときはエラーを表示する
        /// </summary>
        void UpdateSearchWord(string searchWord);

        /// <summary>
        /// Lets the page report whether its current settings pass its checks.
        /// </summary>
        bool CheckSetting();

        /// <summary>
        /// Called once the page content has been rendered, so work needing the visual tree can run
        /// here.
        /// </summary>
        void ContentRendered();
    }
}
