/*
 * Backs a parameter table whose columns are the entries of the manager's ParameterDatas and whose
 * rows are the parameters of one ParameterType. InitParameterDataGridItems builds the rows and
 * then calls the column delegate that the View supplies. The View also supplies delegates for
 * column visibility, headers and width, and each call to them is skipped while it is null. Value
 * changes in any row come back through ParameterChanged, and favourite marks are written back into
 * the ID list given to the constructor.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// ユーザーパラメータ設定ページのViewModel
    /// ※列は機器(ParameterDatasのキー)ごと、行は先頭列のパラメータごとに作る。列はViewが作る
    /// </summary>
    public class UserParameterSettingPageVm : PageVmBase
    {
        /// <summary>
        /// -1 means no row is selected; Shown resets the selection to it.
        /// </summary>
        private int selectedParameterIndex = -1;
        private readonly ParameterType parameterType;
        /// <summary>
        /// The list object passed in is kept and edited in place by SaveFavorite, so anything
        /// holding the same list sees the saved IDs.
        /// </summary>
        private readonly List<int> favoriteIds;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public UserParameterSettingPageVm()
            : this(ParameterType.USER, PanatermManager.Instance.FavoriteUserParameterIds)
        {
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parameterType">表示するパラメータの種類</param>
        /// <param name="favoriteIds">お気に入りのパラメータID</param>
        protected UserParameterSettingPageVm(ParameterType parameterType, List<int> favoriteIds)
        {
            this.parameterType = parameterType;
            this.favoriteIds = favoriteIds;
        }

        /// <summary>
        /// Pageのデータコンテキストを更新したときのイベント
        /// </summary>
        public event EventHandler UpdatePageDataContextChangedHandler;

        #region Property

        /// <summary>
        /// 表示する行
        /// </summary>
        public ObservableCollection<ParameterDataGridRowItem> ParameterDataGridRows { get; private set; } = new ObservableCollection<ParameterDataGridRowItem>();

        /// <summary>
        /// 列(機器のパラメータ)ごとの表示状態
        /// </summary>
        public Dictionary<List<Parameter>, Visibility> ParameterVisibiliy { get; } = new Dictionary<List<Parameter>, Visibility>();

        /// <summary>
        /// 列を作り直すメソッド(Viewが設定する)
        /// </summary>
        public Action InitDataGridColumnsAction { get; set; }

        /// <summary>
        /// 列の表示状態を変えるメソッド(Viewが設定する)
        /// </summary>
        public Action<List<Parameter>, Visibility> ChangeDataGridColumnsVisibility { get; set; }

        /// <summary>
        /// 列の見出しを変えるメソッド(Viewが設定する)
        /// </summary>
        public Action<List<Parameter>, string> ChangeDataGridColumnsHeader { get; set; }

        /// <summary>
        /// 列の見出しを変えるメソッド(ユーザーパラメータのViewが設定する名前)
        /// </summary>
        public Action<List<Parameter>, string> ChangeDataGridColiumnsHeader
        {
            // Both names share one delegate, so setting either one replaces the other.
            get { return this.ChangeDataGridColumnsHeader; }
            set { this.ChangeDataGridColumnsHeader = value; }
        }

        /// <summary>
        /// 表示幅を更新するメソッド(Viewが設定する)
        /// </summary>
        public Action UpdateDataGridVisibleWidth { get; set; }

        /// <summary>
        /// Viewの初期化中か
        /// </summary>
        public bool IsInitializing { get; set; }

        /// <summary>
        /// 16進数入力モードか
        /// </summary>
        public bool IsHexInputMode { get; set; }

        /// <summary>
        /// 範囲外の値の入力を許すか
        /// </summary>
        public bool EnableOutOfRange { get; set; }

        /// <summary>
        /// プログラム電卓対象の選択中のパラメータ
        /// </summary>
        public Parameter NumericBoxSelectedParameter { get; set; }

        /// <summary>
        /// 選択中の行
        /// </summary>
        public int SelectedParameterIndex
        {
            get { return this.selectedParameterIndex; }
            set
            {
                // Setting the same index again raises no change notification.
                if (this.selectedParameterIndex == value)
                {
                    return;
                }

                this.selectedParameterIndex = value;
                this.OnPropertyChanged(() => this.SelectedParameterIndex);
            }
        }

        #endregion

        #region Method

        /// <summary>
        /// 行を作り直し、列をViewに作り直させる
        /// </summary>
        public void InitParameterDataGridItems()
        {
            var datas = PanatermManager.Instance.ParameterDatas;
            var rows = new ObservableCollection<ParameterDataGridRowItem>();
            // Rows come only from the first list that Values yields. A parameter found only in
            // other columns gets no row, and an empty dictionary gives an empty table.
            foreach (var param in datas.Values.FirstOrDefault()?.Where(p => p.ParameterType == this.parameterType) ?? Enumerable.Empty<Parameter>())
            {
                rows.Add(new ParameterDataGridRowItem(param, datas, this.ParameterChanged) { IsFavorite = this.favoriteIds.Contains(param.Id) });
            }

            // The setter is private and raises nothing, so the change is raised here. The View
            // rebuilds its columns only after the new rows are in place.
            this.ParameterDataGridRows = rows;
            this.OnPropertyChanged(() => this.ParameterDataGridRows);
            this.InitDataGridColumnsAction?.Invoke();
        }

        /// <summary>
        /// 保持している列の表示状態をViewに反映する
        /// </summary>
        public void ChangeDataGridColumnVisibility()
        {
            // The loop runs over a copy, so a callback may change the dictionary without breaking
            // it. The width is updated once, after all columns are done.
            foreach (var pair in this.ParameterVisibiliy.ToList())
            {
                this.ChangeDataGridColumnsVisibility?.Invoke(pair.Key, pair.Value);
            }

            this.UpdateDataGridVisibleWidth?.Invoke();
        }

        /// <summary>
        /// データコンテキストの更新を通知する
        /// </summary>
        public void UpdatePageDataContextChanged()
        {
            this.UpdatePageDataContextChangedHandler?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// お気に入りの行のパラメータIDを保存する
        /// </summary>
        public void SaveFavorite()
        {
            this.favoriteIds.Clear();
            // Every parameter in a row shares the row's ID, so the top parameter's ID is the row's
            // ID. The IDs are stored in row order.
            this.favoriteIds.AddRange(this.ParameterDataGridRows.Where(x => x.IsFavorite).Select(x => x.ValidTopParameter.Id));
        }

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public override void Shown()
        {
            // Showing the page always succeeds and clears the selection.
            this.ShownResult = ShownResult.OK;
            this.SelectedParameterIndex = -1;
        }

        private void ParameterChanged(object sender)
        {
            // Any value change in any row raises a change for the whole collection, so bindings on
            // it read it again.
            this.OnPropertyChanged(() => this.ParameterDataGridRows);
        }

        #endregion
    }
}
