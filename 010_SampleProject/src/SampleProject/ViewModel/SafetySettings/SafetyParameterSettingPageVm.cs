/*
 * View model for a safety-parameter grid page, plus a simple row class built from a Parameter or
 * from explicit values. InitParameterDataGridItems asks PanatermManager to fill a private full row
 * list, then UpdateRowVisible copies only the rows that should be shown into
 * ParameterDataGridRows. A row is shown when one of its headers maps to a parameter list holding
 * the row's top parameter and its assortment is not in the hide list. The hide list is chosen
 * through a popup of checkboxes built from the assortments in the full row list. Login events and
 * property changes on displayed parameters both re-run the row filter.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using Newtonsoft.Json;
using SolveRex.ViewModel;
using SolveRex.View;
using SampleProject.Model;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.SafetySettings;

using SampleProject.Types.Enums;
using SampleProject.ViewModel.Common;
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.SafetySettings
{
    public class SafetyParameterDataGridRowItem : ViewModelBase
    {
        /// <summary>
        /// Copies identity and display text from the parameter; the two sample values stay 0.
        /// </summary>
        public SafetyParameterDataGridRowItem(Parameter p)
        {
            Assortment = p.Assrotment;
            No = p.No;
            Name = p.Name;
            Unit = p.Unit;
            NameWithUnit = p.NameWithUnit;
        }

        /// <summary>
        /// Sets only assortment, number, combined label and sample values, so Name and Unit stay
        /// null.
        /// </summary>
        public SafetyParameterDataGridRowItem(int assortment, int no, string namewithunit, int value1, int value2)
        {
            this.Assortment = assortment;
            this.No = no;
            this.NameWithUnit = namewithunit;
            this.SampleValue1 = value1;
            this.SampleValue2 = value2;
        }

        public int Assortment { get; set; } = new int();
        public int No { get; set; } = new int();
        public string Name { get; set; }
        public string Unit { get; set; }
        public string NameWithUnit { get; set; }
        public int SampleValue1 { get; set; } = new int();
        public int SampleValue2 { get; set; } = new int();

    }

    public class SafetyParameterSettingPageVm : PageVmBase
    {
        #region Fields
        /// <summary>
        /// The same prefix builds each filter label and is stripped again to parse it, so with
        /// assortment 3 the label is the prefix followed by "3" and parses back to 3.
        /// </summary>
        string assortmentFilterItemPrefix = Properties.Resources.Class;

        bool isAssortmentFiltered = false;

        int selectedParameterIndex;

        bool isAssortmentPopupOpen = false;

        /// <summary>
        /// Assortment numbers whose rows are filtered out; it is replaced on each popup close.
        /// </summary>
        List<int> hideAssortmentList = new List<int>();

        /// <summary>
        /// Every row built for the page, hidden or not; ParameterDataGridRows is rebuilt from it.
        /// </summary>
        List<ParameterDataGridRowItem> fullParameterDataGridRows = new List<ParameterDataGridRowItem>();
        #endregion

        #region Properties
        public ObservableCollection<ParameterDataGridRowItem> ParameterDataGridRows { get; private set; } = new ObservableCollection<ParameterDataGridRowItem>();
        /// <summary>
        /// Keyed by list reference, so lookups succeed only with the same list instances that
        /// SafetyParameterDatas holds as values.
        /// </summary>
        public Dictionary<List<Parameter>, Visibility> ParameterVisibility { get; private set; } = new Dictionary<List<Parameter>, Visibility>();

        public System.Action InitDataGridColumnsAction { get; set; }
        public System.Action<List<Parameter>, string> ChangeDataGridColumnsHeader { get; set; }
        public ObservableCollection<BooleanStringPair> AssortmentFilterList { get; } = new ObservableCollection<BooleanStringPair>();

        public System.Action UpdateDataGridVisibleWidth { get; set; }

        #region AssortmentFilter
        public bool IsAssortmentFiltered
        {
            get { return isAssortmentFiltered; }
            set
            {
                this.isAssortmentFiltered = value;
                OnPropertyChanged(() => this.IsAssortmentFiltered);
            }
        }
        #endregion
        #region 安全パラメータ表示権限
        public bool CanSafetyParamView
        {
            // Queried on every read, so the value tracks the current safety login; LoginEvent
            // raises the change notification.
            get { return PanatermManager.Instance.SafetyLoginUserInfo.IsPermissionEnabled(Types.Enums.SafetyAttribute.SafetyParameterView); }
        }
        #endregion

        #region 安全パラメータ編集権限
        public bool CanSafetyParamEdit
        {
            get { return PanatermManager.Instance.SafetyLoginUserInfo.IsPermissionEnabled(Types.Enums.SafetyAttribute.SafetyParameterEdit); }
        }
        #endregion
        #region SelectedParameterIndex
        public int SelectedParameterIndex
        {
            get { return this.selectedParameterIndex; }
            set
            {
                // Setting the same index again raises no notification.
                if (this.selectedParameterIndex == value)
                {
                    return;
                }
                this.selectedParameterIndex = value;
                OnPropertyChanged(() => this.SelectedParameterIndex);
            }
        }
        #endregion

        #region IsAssortmentPopupOpen
        public bool IsAssortmentPopupOpen
        {
            get { return isAssortmentPopupOpen; }
            set
            {
                isAssortmentPopupOpen = value;
                OnPropertyChanged(() => this.IsAssortmentPopupOpen);
            }
        }
        #endregion

        #region AssortmentPopupOpenCloseCommand
        public DelegateCommand AssortmentPopupOpenCloseCommand
        {
            private set;
            get;
        }
        #endregion
        #region AssortmentSelectChangeCommand
        public DelegateCommand AssortmentSelectChangeCommand
        {
            private set;
            get;
        }
        #endregion
        #endregion

        public void InitParameterDataGridItems()
        {
            // Returning here leaves any rows from an earlier build in place.
            if (PanatermManager.Instance.SafetyParameterDatas.Count == 0)
            {
                return;
            }
            if (this.InitDataGridColumnsAction == null)
            {
                return;
            }

            this.fullParameterDataGridRows.Clear();
            // The filter passed keeps non-USER parameters and USER parameters whose name contains
            // the DisabledParameter text; ParameterChanged is handed over as the change handler.
            PanatermManager.Instance.InitSafetyParameterDataGridRows(
                this.fullParameterDataGridRows,
                this.ParameterChanged,
                p => !(p.ParameterType == ParameterType.USER && p.Name.IndexOf(Properties.Resources.DisabledParameter) < 0)
                );

            // Selects the first row of the rebuilt grid.
            this.SelectedParameterIndex = 0;

            this.InitDataGridColumnsAction?.Invoke();

            UpdateRowVisible();
        }

        /// <summary>
        /// Only clears the filter state; the visible rows change at the next UpdateRowVisible call.
        /// </summary>
        public void ClearHideAssortmentList()
        {
            this.hideAssortmentList.Clear();
            this.IsAssortmentFiltered = false;
        }

        #region Methods

        #region AssortmentPopupOpenCommand
        /// <summary>
        /// Toggles the popup; opening rebuilds the checkbox list, closing turns unchecked boxes
        /// into the hide list.
        /// </summary>
        void AssortmentPopupOpenCloseCommandExecute()
        {
            if (!IsAssortmentPopupOpen)
            {
                AssortmentFilterList.Clear();
                // Assortments come from all rows, hidden ones included, so a filtered-out class
                // can be re-checked.
                foreach (int assortment in fullParameterDataGridRows.Select(x => x.ValidTopParameter.Assrotment).Distinct())
                {
                    AssortmentFilterList.Add(new BooleanStringPair(!hideAssortmentList.Contains(assortment), $"{assortmentFilterItemPrefix}{assortment}"));
                }
            }

            // The list is filled before the flag flips, so the popup opens on the current
            // selection.
            IsAssortmentPopupOpen = !IsAssortmentPopupOpen;

            if (!IsAssortmentPopupOpen)
            {
                // With assortments 1, 2 and 3 and only 2 unchecked, the hide list becomes [2] and
                // IsAssortmentFiltered becomes true.
                hideAssortmentList = AssortmentFilterList.Where(x => !x.Bool)
                    .Select(x => int.Parse(x.String.Replace(assortmentFilterItemPrefix, string.Empty)))
                    .ToList();
                UpdateRowVisible();

                IsAssortmentFiltered = hideAssortmentList.Count > 0;
            }
        }
        #endregion

        #region AssortmentSelectChangeCommand
        void AssortmentSelectChangeCommandExecute(object param)
        {
            // Any parameter that does not parse as a bool leaves the checkboxes unchanged.
            if (bool.TryParse(param.ToString(), out bool allSelect))
            {
                foreach (var item in AssortmentFilterList)
                {
                    item.Bool = allSelect;
                }
            }
        }
        #endregion

        /// <summary>
        /// Recomputes visibility, enable state and top index of every row, then republishes the
        /// visible ones.
        /// </summary>
        void UpdateRowVisible()
        {
            // Rows are refreshed only when ParameterVisibility has as many entries as
            // SafetyParameterDatas.
            if (ParameterVisibility.Count != PanatermManager.Instance.SafetyParameterDatas.Count)
            {
                return;
            }

            var paramDatas = PanatermManager.Instance.SafetyParameterDatas;

            // 最上位に指定されているパラメータのインデックスを取得
            int visibleTopIndex = 0;
            // Counts the entries before the first visible one in dictionary order: with A hidden
            // and B visible the index is 1; with none visible it equals the entry count.
            foreach (var paramData in PanatermManager.Instance.SafetyParameterDatas)
            {
                if (ParameterVisibility.TryGetValue(paramData.Value, out var visible) && visible == Visibility.Visible)
                {
                    break;
                }
                visibleTopIndex++;
            }

            foreach (var row in this.fullParameterDataGridRows)
            {
                row.VisibleTopIndex = visibleTopIndex;
                bool rowVisible = false;
                //表示されているヘッダーのパラメータが含まれているならRowを表示
                foreach (var header in row.Headers)
                {
                    if (!paramDatas.TryGetValue(header, out var paramList))
                    {
                        continue;
                    }

                    // A row matches when any of its header lists holds a parameter equal to its
                    // valid top parameter.
                    var firstParam = row.ValidTopParameter;

                    var findParam = paramList
                    .FirstOrDefault(p => p.Equals(firstParam));

                    if (findParam != null)
                    {
                        rowVisible = true;

                        // Only matched rows get their enable state from the edit permission.
                        row.IsRowEnabled = this.CanSafetyParamEdit;

                        break;
                    }
                }
                if (!rowVisible)
                {
                    // Unmatched rows are hidden before the assortment filter, which then does not
                    // run for them.
                    row.IsRowVisible = false;
                    continue;
                }


                //分類による絞り込み

                row.SetRowVisible(null, false, this.hideAssortmentList, false);
            }

            // A new collection replaces the old one, so only the property notification tells the
            // view to rebind.
            this.ParameterDataGridRows = new ObservableCollection<ParameterDataGridRowItem>(this.fullParameterDataGridRows.Where(x => x.IsRowVisible == true));
            OnPropertyChanged(() => this.ParameterDataGridRows);
        }
        #endregion

        public override void Shown()
        {
            this.ShownResult = ShownResult.OK;
            // Clears the selection each time the page is shown.
            this.SelectedParameterIndex = -1;

            // Rebuilds only when rows exist and the data entry count differs from the first row's
            // parameter count; an empty row list is not built here.
            if (fullParameterDataGridRows.Count > 0 && PanatermManager.Instance.SafetyParameterDatas.Count() != fullParameterDataGridRows[0].Parameters.Count)
            {
                InitParameterDataGridItems();
            }
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {

            // The passed reason is ignored and Succession is always sent to the base.
            return base.Closing(CloseReason.Succession);
        }

        #region Event
        private void ParameterChanged(object sender, PropertyChangedEventArgs e)
        {
            var param = sender as Parameter;
            if (param != null)
            {
                // Only parameters in currently displayed rows trigger a refresh; changes on hidden
                // rows are ignored.
                var firstParam = this.ParameterDataGridRows.FirstOrDefault(x => x.Parameters.Contains(param));
                if (firstParam == null)
                {
                    return;
                }

                this.UpdateRowVisible();
            }
        }

        /// <summary>
        /// Refreshes both permission bindings and reapplies row enable state after a safety login.
        /// </summary>
        private void LoginEvent()
        {
            this.OnPropertyChanged(() => this.CanSafetyParamView);
            this.OnPropertyChanged(() => this.CanSafetyParamEdit);
            this.UpdateRowVisible();
        }
        #endregion
        public SafetyParameterSettingPageVm()
        {
            this.AssortmentPopupOpenCloseCommand = new DelegateCommand(AssortmentPopupOpenCloseCommandExecute);
            this.AssortmentSelectChangeCommand = new DelegateCommand(AssortmentSelectChangeCommandExecute);

            // The handler targets this instance, so the singleton's event holds a reference to
            // each constructed view model.
            PanatermManager.Instance.SafetyLoginUserInfo.LoginEventHandler -= LoginEvent;
            PanatermManager.Instance.SafetyLoginUserInfo.LoginEventHandler += LoginEvent;
        }
    }
}
