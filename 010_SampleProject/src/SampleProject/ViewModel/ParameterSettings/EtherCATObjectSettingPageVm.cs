/*
 * Builds the EtherCAT object grid. Rows come from the parameters of the first ObjectDatas entry,
 * and each row collects the same-id parameter from every entry. Column creation, visibility and
 * headers are handed to actions the View assigns. Stored visibility is keyed by each entry's
 * parameter list instance and sent to the View under the ObjectDatas key. Shown resets the result
 * to OK and clears the row selection.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.ParameterSettings
{
    /// <summary>
    /// EtherCATオブジェクト設定ページのViewModel
    /// ※列は機器(ObjectDatasのキー)ごと、行は先頭列のオブジェクトごとに作る。列はViewが作る
    /// </summary>
    public class EtherCATObjectSettingPageVm : PageVmBase
    {
        /// <summary>
        /// -1 means no row is selected.
        /// </summary>
        private int selectedParameterIndex = -1;

        /// <summary>
        /// Pageのデータコンテキストを更新したときのイベント
        /// </summary>
        public event EventHandler UpdatePageDataContextChangedHandler;

        #region Property

        /// <summary>
        /// 表示する行
        /// </summary>
        public ObservableCollection<EtherCATObjectDataGridRowItem> ObjectDataGridRows { get; private set; } = new ObservableCollection<EtherCATObjectDataGridRowItem>();

        /// <summary>
        /// 列(機器のオブジェクト)ごとの表示状態
        /// </summary>
        public Dictionary<List<Parameter>, Visibility> ParameterVisibiliy { get; } = new Dictionary<List<Parameter>, Visibility>();

        /// <summary>
        /// 列を作り直すメソッド(Viewが設定する)
        /// </summary>
        public Action<List<ServoAmp>> InitDataGridColumnsAction { get; set; }

        /// <summary>
        /// 列の表示状態を変えるメソッド(Viewが設定する)
        /// </summary>
        public Action<string, Visibility> ChangeDataGridColumnsVisibility { get; set; }

        /// <summary>
        /// 列の見出しを変えるメソッド(Viewが設定する)
        /// </summary>
        public Action<string, string> ChangeDataGridColumnsHeader { get; set; }

        /// <summary>
        /// Viewの初期化中か
        /// </summary>
        public bool IsInitializing { get; set; }

        /// <summary>
        /// 16進数表示モードか
        /// </summary>
        public bool IsHexInputMode { get; set; }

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
                // An equal value returns early, so a repeated assignment raises no notification.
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
            // Column order follows ObjectDatas enumeration, and the first column decides which
            // rows exist; ids missing from it get no row.
            var columns = PanatermManager.Instance.ObjectDatas.Values.Select(x => x.Parameters).ToList();
            var rows = new ObservableCollection<EtherCATObjectDataGridRowItem>();
            // With no ObjectDatas entries an empty list is iterated, leaving the grid with no
            // rows.
            foreach (var param in columns.FirstOrDefault() ?? new List<Parameter>())
            {
                // Each column contributes the first parameter with a matching Id, or null when it
                // has none.
                rows.Add(new EtherCATObjectDataGridRowItem(columns.Select(c => c.FirstOrDefault(p => p.Id == param.Id)).ToList()));
            }

            // The collection is replaced rather than cleared, so the explicit notification below
            // is required.
            this.ObjectDataGridRows = rows;
            this.OnPropertyChanged(() => this.ObjectDataGridRows);
            // Columns are built only after the rows exist; nothing happens when the View has not
            // set the action.
            this.InitDataGridColumnsAction?.Invoke(PanatermManager.Instance.EditDevices.ToList());
        }

        /// <summary>
        /// 保持している列の表示状態をViewに反映する
        /// </summary>
        public void ChangeDataGridColumnVisibility()
        {
            foreach (var pair in PanatermManager.Instance.ObjectDatas)
            {
                // List keys compare by reference, so only entries whose exact Parameters list was
                // stored are updated; other columns keep their current visibility.
                if (this.ParameterVisibiliy.TryGetValue(pair.Value.Parameters, out var visibility))
                {
                    this.ChangeDataGridColumnsVisibility?.Invoke(pair.Key, visibility);
                }
            }
        }

        /// <summary>
        /// 機器の列の見出しを軸番号にする
        /// </summary>
        public void ChangeDataGridColumnHeader()
        {
            // Only devices whose DisplayName is an ObjectDatas key are renamed; for example,
            // SequenceNo 2 gives the Axis resource text followed by 2.
            foreach (var device in PanatermManager.Instance.EditDevices.Where(x => PanatermManager.Instance.ObjectDatas.ContainsKey(x.DisplayName)))
            {
                this.ChangeDataGridColumnsHeader?.Invoke(device.DisplayName, $"{Resources.Axis}{device.SequenceNo}");
            }
        }

        /// <summary>
        /// データコンテキストの更新を通知する
        /// </summary>
        public void UpdatePageDataContextChanged()
        {
            this.UpdatePageDataContextChangedHandler?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public override void Shown()
        {
            this.ShownResult = ShownResult.OK;
            this.SelectedParameterIndex = -1;
        }

        #endregion
    }
}
