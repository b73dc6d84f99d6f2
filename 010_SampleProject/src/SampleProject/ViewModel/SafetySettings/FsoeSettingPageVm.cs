/*
 * Page view model for the FSoE settings grid that keeps a full row list filled by WelvarexManager
 * and exposes only the visible rows as ParameterDataGridRows. The view must set
 * InitDataGridColumnsAction before InitParameterDataGridItems is called, or nothing is loaded. A
 * change callback handed to the manager re-runs the visibility pass when a parameter in a shown
 * row changes. Visibility depends on ParameterVisibility having one entry per FsoeSettingDatas
 * entry.
 */
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.ParameterSettings;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.ViewModel.SafetySettings
{
    public class FsoeSettingPageVm : Pages.PageVmBase
    {
        private int selectedParameterIndex = 0;

        /// <summary>
        /// Every row built by the manager; ParameterDataGridRows is a filtered copy that is
        /// replaced on each visibility pass.
        /// </summary>
        private List<ParameterDataGridRowItem> fullParameterDataGridRows = new();
        public ObservableCollection<ParameterDataGridRowItem> ParameterDataGridRows { get; private set; } = new();
        /// <summary>
        /// Keyed by parameter list instances, which List compares by reference, so lookups need the
        /// very lists held in FsoeSettingDatas.
        /// </summary>
        public Dictionary<List<Parameter>, Visibility> ParameterVisibility { get; private set; } = new();
        public Action InitDataGridColumnsAction { get; set; }
        public Action<List<Parameter>, string> ChangeDataGridColumnsHeader { get; set; }
        public Action UpdateDataGridVisibleWidth { get; set; }

        public int SelectedParameterIndex
        {
            get => this.selectedParameterIndex;
            set
            {
                if (this.selectedParameterIndex == value)
                {
                    return;
                }

                this.selectedParameterIndex = value;
                this.OnPropertyChanged(() => this.SelectedParameterIndex);
            }
        }

        public override void Shown()
        {
            this.ShownResult = ShownResult.OK;

            // -1 leaves no row selected until InitParameterDataGridItems sets 0.
            this.SelectedParameterIndex = -1;
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // The passed reason is ignored; the base always receives Succession.
            return base.Closing(CloseReason.Succession);
        }

        /// <summary>
        /// 画面表示後にデータ設定（画面構築後に初アクセスするパラメーター数が多いサーボのため、倍率先行取得策は無意味）
        /// </summary>
        public void InitParameterDataGridItems()
        {
            // Returns until the view has attached its column callback.
            if (this.InitDataGridColumnsAction == null)
            {
                return;
            }

            this.fullParameterDataGridRows.Clear();
            // The third argument is true for parameters that are not USER type or whose name
            // contains the DisabledParameter text; how it is applied is decided in the manager.
            WelvarexManager.Instance.InitFsoeSettingParameterDataGridRows(this.fullParameterDataGridRows,
            ParameterChanged, p => p.ParameterType != ParameterType.USER ||
                        p.Name.IndexOf(Properties.Resources.DisabledParameter) >= 0);

            this.SelectedParameterIndex = 0;

            // Columns are built after the rows are filled and before visibility is computed.
            this.InitDataGridColumnsAction?.Invoke();

            UpdateRowVisible();
        }


        private void UpdateRowVisible()
        {
            // When the counts differ, rows and ParameterDataGridRows are left as they were.
            if (ParameterVisibility.Count != WelvarexManager.Instance.FsoeSettingDatas.Count)
            {
                return;
            }

            var dicData = WelvarexManager.Instance.FsoeSettingDatas;
            // Counts FsoeSettingDatas entries before the first visible one in enumeration order;
            // e.g. hidden, hidden, visible gives 2, and none visible gives the entry count.
            var visibleTabIndexMax = 0;
            {
                foreach (var kv in WelvarexManager.Instance.FsoeSettingDatas)
                {
                    if (ParameterVisibility.TryGetValue(kv.Value, out var visible) &&
                        visible == Visibility.Visible)
                    {
                        break;
                    }
                    visibleTabIndexMax++;
                }
            }

            foreach (var item in this.fullParameterDataGridRows)
            {
                item.VisibleTopIndex = visibleTabIndexMax;
                var hitflg = false;
                foreach (var head in item.Headers)
                {
                    if (dicData.TryGetValue(head, out var value) &&
                        value.FirstOrDefault(p => p.Equals(item.ValidTopParameter)) != null)
                    {
                        hitflg = true;
                        break;
                    }
                }

                // This loop only sets IsRowVisible to false; a row hidden once is not made visible
                // again here.
                if (!hitflg)
                {
                    item.IsRowVisible = false;
                }
            }

            // A new collection is assigned instead of being edited, so the property change has to
            // be raised.
            this.ParameterDataGridRows =
                new ObservableCollection<ParameterDataGridRowItem>(this.fullParameterDataGridRows.Where(x => x.IsRowVisible));
            OnPropertyChanged(() => ParameterDataGridRows);
        }

        private void ParameterChanged(object sender, PropertyChangedEventArgs e)
        {
            var param = sender as Parameter;
            if (param != null)
            {
                // Only shown rows are searched, so changes to parameters of hidden rows do not
                // trigger a visibility pass.
                var row = ParameterDataGridRows.FirstOrDefault(x => x.Parameters.Contains(param));

                if (row == default)
                {
                    return;
                }

                UpdateRowVisible();
            }
        }
    }
}
