/*
 * Splits the waveform monitor's measurement data between two dialog lists: MeasuredDatas holds
 * items not yet graphed and GraphTargetDatas holds items to graph. Double-clicking a measured item
 * moves it to the graph list. Delete moves a graph item back, re-sorted by Index, unless its
 * LineTag equals the protected tag. Only one of the two selections is held at a time, and each
 * selection change refreshes the parameter text and the delete command's enabled state. Closing
 * writes GraphTargetDatas into the caller's graphVisibleDatas list, the same list object the
 * constructor received.
 */
using SolveRex.ViewModel;
using SampleProject.ViewModel.Dialogs;
using SampleProject.Model.WaveGraphic;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 計測・グラフ追加ダイアログVm
    /// </summary>
    public class MeasurementGraphSelectDialogVm : DialogVmBase
    {
        /// <summary>波形モニタの全計測データ</summary>
        private List<WaveGraphicData> allMeasuredData;

        /// <summary>グラフ表示可能データ</summary>
        private List<WaveGraphicData> graphVisibleDatas;

        /// <summary>選択中の計測データ</summary>
        private WaveGraphicData selectedMeasuredData = null;

        /// <summary>選択中のグラフ対象データ</summary>
        private WaveGraphicData selectedGraphTargetData = null;

        /// <summary>グラフのデフォルト項目のタグ(削除不可)</summary>
        private readonly string proactedGraphTag = string.Empty;

        /// <summary>計測パラメータ</summary>
        public ObservableCollection<string> MeasurementParameter { get; set; } = new ObservableCollection<string>();

        /// <summary>表示中の計測データ</summary>
        public ObservableCollection<WaveGraphicData> MeasuredDatas { get; } = new ObservableCollection<WaveGraphicData>();

        /// <summary>グラフ可能データ</summary>
        public ObservableCollection<WaveGraphicData> GraphTargetDatas { get; } = new ObservableCollection<WaveGraphicData>();

        /// <summary>
        /// Constructor
        /// </summary>
        public MeasurementGraphSelectDialogVm(List<WaveGraphicData> allMeasuredData, List<WaveGraphicData> graphVisibleDatas, string proactedGraphTag)
        {
            this.proactedGraphTag = proactedGraphTag;
            // Commands are created before UpdateMeasuredItemList runs, because that method sets
            // both selection properties and their setters call
            // DeleteGraphItemCommand.RaiseCanExecuteChanged.
            this.MeasuredDatasDoubleClickCommand = new DelegateCommand(this.ExecuteMeasuredDatasDoubleClickCommand);
            this.MeasuredDatasFocusCommand = new DelegateCommand(() => { this.UpdateMeasurementInfoText(this.selectedMeasuredData); });
            this.GraphTargetDatasFocusCommand = new DelegateCommand(() => { this.UpdateMeasurementInfoText(this.selectedGraphTargetData); });
            this.DeleteGraphItemCommand = new DelegateCommand(this.ExecuteDeleteGraphItemCommand, this.CanDeleteGraphItem);
            this.DeleteDoubleClickCommand = new DelegateCommand(this.ExecuteDeleteDoubleClickCommand);
            this.CloseCommand = new DelegateCommand(this.ExecuteCloseCommand);
            // Both lists must be assigned before UpdateMeasuredItemList, which reads them to fill
            // the two collections.
            this.allMeasuredData = allMeasuredData;
            this.graphVisibleDatas = graphVisibleDatas;
            this.UpdateMeasuredItemList();
        }

        /// <summary>ダイアログのタイトル</summary>
        public string Title { get { return Properties.Resources.GraphAdd; } }

        /// <summary>ダイアログの処理結果</summary>
        public bool DialogResult { get; private set; } = false;

        /// <summary>
        /// 選択中の計測データ
        /// </summary>
        public WaveGraphicData SelectedMeasuredData
        {
            get { return this.selectedMeasuredData; }
            set
            {
                this.selectedMeasuredData = value;
                // Selecting in one list clears the other selection, so delete and the parameter
                // text follow only the most recently selected list.
                this.selectedGraphTargetData = null;
                this.OnPropertyChanged(() => this.SelectedMeasuredData);
                this.OnPropertyChanged(() => this.SelectedGraphTargetData);
                // Re-evaluates CanDeleteGraphItem so the delete button tracks the new selection.
                this.DeleteGraphItemCommand.RaiseCanExecuteChanged();
                this.UpdateMeasurementInfoText(this.selectedMeasuredData);
            }
        }

        /// <summary>
        /// 選択中のグラフ対象データ
        /// </summary>
        public WaveGraphicData SelectedGraphTargetData
        {
            get { return this.selectedGraphTargetData; }
            set
            {
                // Clearing the measured selection here mirrors the other setter, so at most one
                // selection is non-null.
                this.selectedMeasuredData = null;
                this.selectedGraphTargetData = value;
                this.OnPropertyChanged(() => this.SelectedMeasuredData);
                this.OnPropertyChanged(() => this.SelectedGraphTargetData);
                this.DeleteGraphItemCommand.RaiseCanExecuteChanged();
                this.UpdateMeasurementInfoText(this.selectedGraphTargetData);
            }
        }

        /// <summary>計測データのダブルクリックイベント</summary>
        public DelegateCommand MeasuredDatasDoubleClickCommand { get; }

        /// <summary>計測データのフォーカスイベント</summary>
        public DelegateCommand MeasuredDatasFocusCommand { get; }

        /// <summary>グラフ対象データのフォーカスイベント</summary>
        public DelegateCommand GraphTargetDatasFocusCommand { get; }

        /// <summary>削除クリックイベント</summary>
        public DelegateCommand DeleteGraphItemCommand { get; }

        /// <summary>削除ダブルクリックイベント</summary>
        public DelegateCommand DeleteDoubleClickCommand { get; }

        /// <summary>閉じるクリックイベント</summary>
        public DelegateCommand CloseCommand { get; }

        /// <summary>
        /// 計測データのダブルクリックイベント処理
        /// </summary>
        private void ExecuteMeasuredDatasDoubleClickCommand()
        {
            if (this.SelectedMeasuredData == null)
            {
                return;
            }
            // The item is appended to the end, so graph list order follows the order in which
            // items were added.
            this.GraphTargetDatas.Add(this.SelectedMeasuredData);
            this.MeasuredDatas.Remove(this.SelectedMeasuredData);
            // Clearing the selection also empties the parameter text and disables delete through
            // the setter.
            this.SelectedMeasuredData = null;
        }

        /// <summary>
        /// 削除ダブルクリックイベント処理
        /// </summary>
        private void ExecuteDeleteDoubleClickCommand()
        {
            // The double-click path is not guarded by the command's CanExecute, so it repeats the
            // check itself and keeps the protected item from being removed this way.
            if (!this.CanDeleteGraphItem(null))
            {
                return;
            }
            this.ExecuteDeleteGraphItemCommand(null);
        }

        /// <summary>
        /// 削除クリックイベント処理
        /// </summary>
        private void ExecuteDeleteGraphItemCommand(object obj)
        {
            if (this.SelectedGraphTargetData == null)
            {
                return;
            }
            this.MeasuredDatas.Add(this.SelectedGraphTargetData);
            // Re-sorting puts a returned item back in its place. Example: Index values 1 and 3
            // plus a returned 2 give 1, 3, 2 after the Add, and the list is rebuilt as 1, 2, 3.
            var orderForMeasuredDatas = MeasuredDatas.OrderBy(ord => ord.Index).ToList();
            // The collection is cleared and refilled from the sorted copy, because
            // ObservableCollection has no in-place sort.
            MeasuredDatas.Clear();
            orderForMeasuredDatas.ForEach(f => { MeasuredDatas.Add(f); });
            // This removal still reads SelectedGraphTargetData, so it must come before the
            // selection is set to null on the next line.
            this.GraphTargetDatas.Remove(this.SelectedGraphTargetData);
            this.SelectedGraphTargetData = null;
            this.DeleteGraphItemCommand.RaiseCanExecuteChanged();
        }

        /// <summary>
        /// 削除クリック可能判定
        /// </summary>
        private bool CanDeleteGraphItem(object obj)
        {
            // The default graph item is recognised only by its LineTag matching proactedGraphTag,
            // so every item with that tag is undeletable.
            return (this.SelectedGraphTargetData != null
                && this.SelectedGraphTargetData.LineTag != this.proactedGraphTag );
        }

        /// <summary>
        /// 閉じるクリックイベント処理
        /// </summary>
        private void ExecuteCloseCommand(object obj)
        {
            // Saving happens before the window closes, and it changes the caller's list directly,
            // so the result is available as soon as the dialog returns.
            this.SaveGraphTargetData();
            this.DialogResult = true;
            // The owner-supplied CloseDialogWindow delegate from the base class closes the window.
            this.CloseDialogWindow.Invoke(this);
        }

        /// <summary>
        /// 計測アイテムの種別リスト更新
        /// </summary>
        private void UpdateMeasuredItemList()
        {
            this.MeasuredDatas.Clear();
            // Items already in graphVisibleDatas, as judged by Contains, are left out, so an item
            // that appears in both inputs is shown only in the graph list.
            foreach (var data in this.allMeasuredData.Where(x => !this.graphVisibleDatas.Contains(x)))
            {
                this.MeasuredDatas.Add(data);
            }
            this.GraphTargetDatas.Clear();
            foreach (var data in this.graphVisibleDatas)
            {
                this.GraphTargetDatas.Add(data);
            }
            // Resetting both selections also clears the parameter text and sets the delete
            // command's state for the fresh lists.
            this.SelectedMeasuredData = null;
            this.SelectedGraphTargetData = null;
        }

        /// <summary>
        /// 計測情報の表示
        /// </summary>
        private void UpdateMeasurementInfoText(WaveGraphicData waveGraphicData)
        {
            // Clearing before the null check empties the displayed parameters when nothing is
            // selected.
            this.MeasurementParameter.Clear();
            if (waveGraphicData == null)
            {
                return;
            }
            // The collection is replaced by a new instance, so the property change must be raised
            // for bindings to pick it up.
            this.MeasurementParameter = waveGraphicData.WaveGraphicParameter.GetMeasurementParameterStr(waveGraphicData);
            this.OnPropertyChanged(() => this.MeasurementParameter);
        }

        /// <summary>
        /// 表示アイテムを更新
        /// </summary>
        private void SaveGraphTargetData()
        {
            // The caller's list is cleared and refilled in place rather than reassigned, so
            // callers holding it see the new contents in GraphTargetDatas order.
            this.graphVisibleDatas.Clear();
            foreach (var data in this.GraphTargetDatas)
            {
                this.graphVisibleDatas.Add(data);
            }
        }
    }
}
