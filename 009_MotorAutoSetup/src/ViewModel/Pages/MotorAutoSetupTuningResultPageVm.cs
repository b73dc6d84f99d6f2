/*
 * Builds and maintains the tuning-result comparison grid. It has one column for the connected
 * servo amp and one for each MAS file held by MotorAutoSetupManager, and it handles the commands
 * that edit that grid. InitializeDataGrid rebuilds the manager's shared column list.
 * InitializeDataGridItems then rebuilds every row from that list and calls back into the view
 * through the two Action properties. Rows come in two kinds: five fixed rows (date, real and
 * command line colours, sampling cycle, overshoot) inserted at the top, and one or more parameter
 * rows per entry of a fixed parameter table. After any rebuild, UpdateParameterDifferFlags marks
 * rows whose values differ across columns when comparison is switched on.
 */
using MotorAutoSetup.Common;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using MotorAutoSetup.View.Dialogs;
using MotorAutoSetup.ViewModel.Dialogs;
using MotorAutoSetup.ViewModel.Items;
using OxyPlot;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows.Media;
using ColorDialog = System.Windows.Forms.ColorDialog;
using DialogResult = System.Windows.Forms.DialogResult;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// Page view model whose state lives largely in MotorAutoSetupManager.Instance, so other pages
    /// that change the file list or column settings are picked up through NotifyMasDataChanged.
    /// </summary>
    public class MotorAutoSetupTuningResultPageVm : MotorAutoSetupStepPageBase
    {
        /// <summary>
        /// Grid position used by the line-colour command; column 0 is excluded there, and column n
        /// selects item n-1 of a row.
        /// </summary>
        public class CellInfo
        {
            public int Row { get; set; }
            public int Columun { get; set; }
        }

        /// <summary>
        /// Read by ExecuteSelectLineColorCommand to decide which row and column to recolour; starts
        /// at row 0, column 0, which the command ignores.
        /// </summary>
        public CellInfo CellInfoValue { get; set; } = new CellInfo();
        public DelegateCommand SelectLineColorCommand { get; set; }
        /// <summary>
        /// Rebuilt from scratch by InitializeDataGridItems; rows 0 to 4 are the fixed rows and
        /// parameter rows follow, each row holding one item per entry of the manager's column list.
        /// </summary>
        public ObservableCollection<MASDataGridRowItem> MASDataGridRowItems { get; set; } = new ObservableCollection<MASDataGridRowItem>();
        public DelegateCommand EditColumnCommand { get; private set; }
        public DelegateCommand CompareColumnCommand { get; private set; }
        public DelegateCommand ShowCommandCurrentResponseCommand { get; private set; }
        public DelegateCommand ShowFrequencyCharacteristicCommand { get; private set; }
        /// <summary> カラムデータの配列を指定します。 </summary>
        public List<TuningResultColumnData> ColumnDataSourceList { get; set; }
        /// <summary>
        /// Plain auto-properties; the two Show commands raise their change notifications by hand
        /// and keep exactly one of them true.
        /// </summary>
        public bool IsCheckedCommandCurrentResponse { get; set; } = true;
        public bool IsCheckedFrequencyCharacteristic { get; set; } = false;
        public TuningResultGraphPageVm TuningResultGraphPageVm { get; set; }

        /// <summary>
        /// Invoked at the end of every InitializeDataGridItems call when set; a null value simply
        /// skips the callback.
        /// </summary>
        public Action InitDataGridColumnsAction { get; set; }
        public Action ChangeDataGridColumnsVisibilityAction { get; set; }
        /// <summary>
        /// Servo amp captured once in the constructor; it supplies the live column's data and the
        /// master parameter definitions used to lay out rows.
        /// </summary>
        private MotorAutoSetup.Model.ServoAmp amp;
        /// <summary>
        /// Set only after the constructor's first grid build, so Shown refreshes only once
        /// construction has completed.
        /// </summary>
        private bool isInitialized = false;
        private bool isCompareCheck = false;
        /// <summary>
        /// When true, UpdateParameterDifferFlags compares row values; EditColumnCommandExecute
        /// forces it false when one or no column was visible.
        /// </summary>
        public bool IsCompareCheck
        {
            get { return isCompareCheck; }
            set
            {
                isCompareCheck = value;
                OnPropertyChanged(() => this.IsCompareCheck);
            }
        }

        private bool isCompareCheckBoxEnable = false;
        public bool IsCompareCheckBoxEnable
        {
            get { return isCompareCheckBoxEnable; }
            set
            {
                isCompareCheckBoxEnable = value;
                OnPropertyChanged(() => this.IsCompareCheckBoxEnable);
            }
        }

        /// <summary>
        /// Read-only pass-through to the manager; Shown raises its change notification because the
        /// view cannot observe the manager directly.
        /// </summary>
        public bool IsDecimalVisible 
        {
            get { return MotorAutoSetupManager.Instance.IsDecimalVisible; }
        }

        /// <summary>
        /// Stored on the manager, not on this page, so every page shares the setting.
        /// </summary>
        public bool IsDecimalCheck
        {
            get { return MotorAutoSetupManager.Instance.IsDecimal; }
            set
            {
                MotorAutoSetupManager.Instance.IsDecimal = value;
                OnPropertyChanged(() => this.IsDecimalCheck);
                // Rebuilds the grid so the rows are recreated from the parameters after the flag
                // has changed.
                NotifyMasDataChanged();
            }
        }

        /// <summary>
        /// Commands are wired before InitializeDataGrid runs, and isInitialized is set last so that
        /// Shown skips nothing once the first build is done.
        /// </summary>
        public MotorAutoSetupTuningResultPageVm()
        {
            amp = MotorAutoSetupManager.Instance.ServoAmp;
            this.EditColumnCommand = new DelegateCommand(this.EditColumnCommandExecute);
            this.CompareColumnCommand = new DelegateCommand(this.CompareColumnCommandExecute);
            this.ShowCommandCurrentResponseCommand = new DelegateCommand(this.ShowCommandCurrentResponseCommandExecute);
            this.ShowFrequencyCharacteristicCommand = new DelegateCommand(this.ShowFrequencyCharacteristicCommandExecute);
            this.SelectLineColorCommand = new DelegateCommand(this.ExecuteSelectLineColorCommand);
            // The graph view model for this page is constructed with false.
            this.TuningResultGraphPageVm = new TuningResultGraphPageVm(false);
            // Holds the manager's list as it is at construction; the colour command indexes
            // through this property, while the other methods go to the manager directly.
            this.ColumnDataSourceList = MotorAutoSetupManager.Instance.ColumnDataSourceList;
            this.InitializeDataGrid();
            this.isInitialized = true;
        }

        /// <summary>
        /// Called when the page becomes visible. It refreshes the grid, then passes the amp's (9,
        /// 0) parameter to ChangeShowTypeForConvertibleParameters and re-announces
        /// IsDecimalVisible.
        /// </summary>
        public override void Shown()
        {
            if (this.isInitialized)
            {
                this.NotifyMasDataChanged();
            }

            // Same (Assort, No) pair that InitializeDataGridItems uses to decide which convertible
            // rows and cells apply.
            var pc = this.amp.Parameters.GetParameter(9, 0);

            amp.Parameters.ChangeShowTypeForConvertibleParameters(pc);

            OnPropertyChanged(() => this.IsDecimalVisible);
        }

        /// <summary>
        /// DataGrid用のデータを通知
        /// </summary>
        public override void NotifyMasDataChanged()
        {
            // The expected count is the file count plus one, because InitializeDataGrid always
            // puts the live amp column at index 0. For example, 2 files with 3 columns needs no
            // rebuild, while 3 files with 3 columns triggers a full column rebuild.
            var columnCount = MotorAutoSetupManager.Instance.ColumnDataSourceList.Count;
            var expectedColumnCount = MotorAutoSetupManager.Instance.MASFileList.Count + 1;
            if (columnCount != expectedColumnCount)
            {
                this.InitializeDataGrid();
                //DataGrid用のデータを作り直したときは、Parameter差分フラグを更新する
                UpdateParameterDifferFlags(this.IsCompareCheck);
                // After a column rebuild, the compare checkbox is re-enabled regardless of how
                // many columns are visible.
                this.IsCompareCheckBoxEnable = true;
                return;
            }

            // With the column count unchanged, only the rows are regenerated, which keeps each
            // column's existing settings.
            this.InitializeDataGridItems();
            UpdateParameterDifferFlags(this.IsCompareCheck);
        }

        /// <summary>
        /// LineColor傾向線色をを編集するハンドラー。
        /// グラフの色も変更する。
        /// </summary>
        private void ExecuteSelectLineColorCommand()
        {
            // Proceeds only for a data column (Columun not 0) on row 1 (real line colour) or row 2
            // (command line colour), matching the insertion order in InitializeDataGridItems.
            if (!(this.CellInfoValue.Columun != 0 && (this.CellInfoValue.Row == 1 || this.CellInfoValue.Row == 2)))
                return;

            // Grid columns are offset by one from MASDataGridItems, so Columun 3 reads item 2 of
            // the chosen row.
            Color color1 = this.MASDataGridRowItems[this.CellInfoValue.Row].MASDataGridItems[this.CellInfoValue.Columun - 1].LineColor;
            // The dialog is seeded with the cell's current colour, and the alpha is forced to 255.
            using (ColorDialog colorDialog = new ColorDialog()
            {
                Color = System.Drawing.Color.FromArgb(byte.MaxValue, color1.R, color1.G, color1.B)
            })
            {
                if (colorDialog.ShowDialog() != DialogResult.OK)
                    return;

                // Row 1 writes the column's RealColor and row 2 writes its CommandColor, mirroring
                // how rows 1 and 2 were filled from WaveGraphics. The chosen colour is again made
                // fully opaque.
                if (this.CellInfoValue.Row == 1)
                {
                    this.ColumnDataSourceList[this.CellInfoValue.Columun - 1].MASFileData.WaveGraphics.RealColor = OxyColor.FromArgb(byte.MaxValue, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B);
                }
                else
                {
                    this.ColumnDataSourceList[this.CellInfoValue.Columun - 1].MASFileData.WaveGraphics.CommandColor = OxyColor.FromArgb(byte.MaxValue, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B);
                }

                // Updates the grid cell as well, so the swatch changes without a row rebuild.
                this.MASDataGridRowItems[this.CellInfoValue.Row].MASDataGridItems[this.CellInfoValue.Columun - 1].LineColor = Color.FromArgb(byte.MaxValue, colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B);
            }

            // Only reached after OK, because a cancelled dialog returns inside the using block.
            // The graph is redrawn for the WaveGraphics index of the edited column.
            MotorAutoSetupManager.Instance.ChangeColorGraph(this.ColumnDataSourceList[this.CellInfoValue.Columun - 1].MASFileData.WaveGraphics.Index);
        }

       /// <summary>
       /// Selects the command/current response view and clears the frequency view; both
       /// notifications are raised because the properties do not notify on their own.
       /// </summary>
       private void ShowCommandCurrentResponseCommandExecute()
        {
            IsCheckedCommandCurrentResponse = true;
            IsCheckedFrequencyCharacteristic = false;
            OnPropertyChanged(() => this.IsCheckedCommandCurrentResponse);
            OnPropertyChanged(() => this.IsCheckedFrequencyCharacteristic);
        }

        private void ShowFrequencyCharacteristicCommandExecute()
        {
            IsCheckedCommandCurrentResponse = false;
            IsCheckedFrequencyCharacteristic = true;
            OnPropertyChanged(() => this.IsCheckedCommandCurrentResponse);
            OnPropertyChanged(() => this.IsCheckedFrequencyCharacteristic);
        }

        /// <summary>
        /// Splits the manager's columns by Visibility and hands the split to the column-edit
        /// dialog. On OK it applies the dialog's lists back onto the column objects, then rebuilds
        /// rows and comparison state.
        /// </summary>
        private void EditColumnCommandExecute()
        {
            ObservableCollection<TuningResultColumnData> viewList = new ObservableCollection<TuningResultColumnData>();
            ObservableCollection<TuningResultColumnData> hiddenList = new ObservableCollection<TuningResultColumnData>();
            foreach (TuningResultColumnData v in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                if (v.Visibility)
                    viewList.Add(v);
                else
                    hiddenList.Add(v);
            }
            // The dialog instance is stored on the manager before it is shown.
            MotorAutoSetupManager.Instance.EditMASDataColumnDialog = new EditMASDataColumnDialog();
            EditMASDataColumnDialogVm dataColumnDialogVm = MotorAutoSetupManager.Instance.EditMASDataColumnDialog.DataContext as EditMASDataColumnDialogVm;
            // If the dialog's DataContext is not an EditMASDataColumnDialogVm, nothing is shown
            // and no column changes.
            if (dataColumnDialogVm == null)
                return;
            dataColumnDialogVm.InitializeList(viewList, hiddenList);
            MotorAutoSetupManager.Instance.EditMASDataColumnDialog.ShowDialog();
            // Cancelling leaves every column's Visibility and IsSelected as they were.
            if (!dataColumnDialogVm.IsOk)
                return;
            foreach (TuningResultColumnData v in dataColumnDialogVm.ViewList)
            {
                v.Visibility = true;
            }
            // Hidden columns are also deselected, so no hidden column stays selected.
            foreach (TuningResultColumnData v in dataColumnDialogVm.HiddenList)
            {
                v.Visibility = false;
                v.IsSelected = false;
            }
            // Rows are rebuilt so that the existence checks in InitializeDataGridItems, which look
            // at visible columns only, reflect the new visibility.
            this.InitializeDataGridItems();

            // With at most one entry in viewList there is nothing to compare, so comparison is
            // both turned off and disabled.
            if (viewList.Count <= 1)
            {
                this.IsCompareCheckBoxEnable = false;
                this.IsCompareCheck = false;
            } 
            else
            {
                this.IsCompareCheckBoxEnable = true;
            }
            UpdateParameterDifferFlags(this.IsCompareCheck);

            // Lets the view apply the new Visibility values to its columns when the callback is
            // set.
            if (this.ChangeDataGridColumnsVisibilityAction != null)
                this.ChangeDataGridColumnsVisibilityAction();
        }

        /// <summary>
        /// Rebuilds the manager's column list from scratch, with the live amp first and then each
        /// file in MASFileList. It carries over IsSelected and Visibility by position, hooks each
        /// column to the graph refresh, and then rebuilds the rows.
        /// </summary>
        private void InitializeDataGrid()
        {
            // Flags are copied out before Clear because the column objects are replaced; they are
            // later restored by index, not matched by file.
            var beforeArrayLength = MotorAutoSetupManager.Instance.ColumnDataSourceList.Count;
            var beforeArrayIsSelected = MotorAutoSetupManager.Instance.ColumnDataSourceList
                .Select(v => v.IsSelected).ToArray();
            var beforeArrayVisibility = MotorAutoSetupManager.Instance.ColumnDataSourceList
                .Select(v => v.Visibility).ToArray();

            // Everything after this point assumes index 0 is the live amp column;
            // NotifyMasDataChanged's count check relies on that.
            MotorAutoSetupManager.Instance.ColumnDataSourceList.Clear();

            // The live column has no time stamp, which makes its date cell show "-", and it uses
            // the amp's own parameters and wave graphics.
            MASFileData fileData = new MASFileData();
            fileData.FileName = Resources.MsgConnecting;
            fileData.TimeStamp = null;
            fileData.Parameters = this.amp.Parameters;
            fileData.WaveGraphics = this.amp.WaveGraphics;
            // The live column's sampling cycle is set to the amp's minimum sampling cycle; the
            // sampling-cycle row shows this value.
            fileData.WaveGraphics.SamplingCycle = amp.MinimumSamplingCycle;
            MotorAutoSetupManager.Instance.ColumnDataSourceList.Add(new TuningResultColumnData(fileData, true));

            // File columns follow in MASFileList order, so column i + 1 shows file i.
            foreach (var masFileData in MotorAutoSetupManager.Instance.MASFileList)
                MotorAutoSetupManager.Instance.ColumnDataSourceList.Add(new TuningResultColumnData(masFileData, true));

            // Restores saved flags position by position. For example, 3 columns before and 4 after
            // restores indices 0 to 2, while index 3 keeps the values from its constructor.
            for (int i = 0; i < beforeArrayLength; ++i)
            {
                MotorAutoSetupManager.Instance.ColumnDataSourceList[i].IsSelected = beforeArrayIsSelected[i];
                MotorAutoSetupManager.Instance.ColumnDataSourceList[i].Visibility = beforeArrayVisibility[i];
            }

            // Every column's UpdateColumnDataEvent is set to the manager's RefreshGraph, replacing
            // any previous handler.
            foreach (var data in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                data.UpdateColumnDataEvent = new EventHandler(MotorAutoSetupManager.Instance.RefreshGraph);
            }

            this.InitializeDataGridItems();
            UpdateParameterDifferFlags(this.IsCompareCheck);
        }

        /// <summary>
        /// Regenerates all rows. It first scans the visible columns' (9, 0) display values to
        /// decide which convertible row variants are needed, then adds parameter rows in sorted
        /// order, inserts the five fixed rows at the top, and finally notifies the view.
        /// </summary>
        private void InitializeDataGridItems()
        {
            this.MASDataGridRowItems.Clear();

            // Set while scanning visible columns: exists_0_1 for display values 0 or 1, exists_2
            // for 2 and exists_VCM for 3; any other value sets none of them.
            bool exists_0_1 = false;
            bool exists_2 = false;
            bool exists_VCM = false;

            foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                // Hidden columns do not count towards which row variants exist, although every row
                // still gets a cell for every column.
                if (!columnData.Visibility)
                    continue;

                // A column without this parameter contributes nothing to the existence flags.
                var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);
                if (dispPar == null)
                    continue;

                switch (dispPar.DisplayValue)
                {
                    case 0:
                    case 1:
                        exists_0_1 = true;
                        break;
                    case 2:
                        exists_2 = true;
                        break;
                    case 3:
                        exists_VCM = true;
                        break;
                }
            }

            // Each entry is an (Assort, No) pair looked up in the amp's parameters; entries the
            // amp does not define are skipped below.
            var basedOrder = new List<Tuple<int, int>>() // (Assort, No)
            {
                new Tuple<int, int>(9, 0), //ハードウェア制限
                new Tuple<int, int>(9, 3), //推力定数
                new Tuple<int, int>(9, 4), //起電力定数
                new Tuple<int, int>(9, 5), //コイル重量
                new Tuple<int, int>(9, 6), //コイル長
                new Tuple<int, int>(9, 7), //相抵抗
                new Tuple<int, int>(9, 11), //モータ合計抵抗
                new Tuple<int, int>(9, 1), //ケーブル抵抗
                new Tuple<int, int>(3, 23),//ドライバ最大出力電流容量
                new Tuple<int, int>(9, 2), //ドライバ最大瞬時出力電流
                new Tuple<int, int>(9, 30), //ドライバ最大定格出力電流
                new Tuple<int, int>(0, 13), //ドライバ定格出力電流
                new Tuple<int, int>(9, 10), //モータ定格
                new Tuple<int, int>(9, 20), //モータ瞬時
                new Tuple<int, int>(6, 15), //セトリング時間
                new Tuple<int, int>(9, 8), //最大加速度
                new Tuple<int, int>(9, 9), //最大減速度
                new Tuple<int, int>(9, 12), //現在加速度
                new Tuple<int, int>(9, 13), //現在減速度
                new Tuple<int, int>(9, 14), //加速度/減速度補正率
                new Tuple<int, int>(9, 48), //過渡項定格出力時間合成
                new Tuple<int, int>(9, 49), //過渡項瞬時出力時間合成
                new Tuple<int, int>(3, 26), //ドライブ機能
                new Tuple<int, int>(9, 21) //位置偏差過大設定
            };

            // The final order puts (9, 0) first, then sorts by Assort and then No. That gives
            // (9,0), (0,13), (3,23), (3,26), (6,15), (9,1), (9,2) and so on, ending with (9,49).
            var beforeItem = basedOrder.FirstOrDefault(x => x.Item1 == 9 && x.Item2 == 0);

            basedOrder = basedOrder.OrderBy(x => x == beforeItem ? 0 : 1).ThenBy(x => x.Item1).ThenBy(x => x.Item2).ToList();

            var parameters = this.amp.Parameters;

            foreach (var p in basedOrder)
            {
                ParametersConfig pc = parameters.GetParameter(p.Item1, p.Item2);

                // Row layout follows the amp's parameter set, so a parameter the amp lacks gets no
                // row even when a file has it.
                if (pc == null)
                    continue;

                var cp = parameters.GetConvertibleParameter(p.Item1, p.Item2);


                // When the parameter is not convertible, (9, 2) and (9, 3) become rows tied to the
                // Linear and Rotary motor types; every other parameter becomes an ordinary row.
                if (cp == null)
                {
                    // The row's cells are filled only for columns whose (9, 0) value equals the
                    // Linear motor type.
                    if (pc.Assort == 9 && pc.No == 2) {
                        this.MASDataGridRowItems.Add(CreateRowItemForLimitedParameter(pc, ConvertibleParameter.MotorType.Linear));
                        continue;
                    }

                    if (pc.Assort == 9 && pc.No == 3) {
                        this.MASDataGridRowItems.Add(CreateRowItemForLimitedParameter(pc, ConvertibleParameter.MotorType.Rotary));
                        continue;
                    }

                    // An ordinary row shows the value in every column, or "-" where a column lacks
                    // the parameter.
                    this.MASDataGridRowItems.Add(CreateRowItemForNormalParameter(pc));

                    continue;
                }

                // A convertible parameter can produce zero, one or two rows, depending on its type
                // and the existence flags gathered above.
                var convertedRow = CreateRowItemForConvertibleParameter(pc, cp, exists_0_1, exists_2, exists_VCM);
                foreach (var r in convertedRow)
                {
                    this.MASDataGridRowItems.Add(r);
                }
            }

            {
                // The date row ends up at index 0; the live column has no time stamp and shows
                // "-".
                var row1 = new MASDataGridRowItem();
                row1.RowLabel = Resources.MsgDate;

                foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                {
                    var item = new MASDataGridItem();
                    // A file with a time stamp shows it formatted with ToString() using the
                    // current culture.
                    if (columnData.MASFileData.TimeStamp != null)
                    {
                        item.DisplayValue = columnData.MASFileData.TimeStamp.Value.ToString();
                    }
                    else
                    {
                        item.DisplayValue = "-";
                    }
                    row1.MASDataGridItems.Add(item);
                }
                this.MASDataGridRowItems.Insert(0, row1);


                // Rows 1 and 2 hold the real and command line colours, and
                // ExecuteSelectLineColorCommand depends on exactly these indices.
                var row2 = new MASDataGridRowItem();
                var row3 = new MASDataGridRowItem();
                row2.RowLabel = Resources.DataGridRcurrentColor;
                row3.RowLabel = Resources.DataGridCcurrentColor;

                foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                {
                    var item2 = new MASDataGridItem();
                    var item3 = new MASDataGridItem();
                    item2.SetGraphColor(columnData.MASFileData.WaveGraphics.RealColor);
                    item3.SetGraphColor(columnData.MASFileData.WaveGraphics.CommandColor);

                    row2.MASDataGridItems.Add(item2);
                    row3.MASDataGridItems.Add(item3);
                }
                // The colour rows are inserted after the date row is at index 0, so the date row
                // stays first.
                this.MASDataGridRowItems.Insert(1, row2);
                this.MASDataGridRowItems.Insert(2, row3);


                var row4 = new MASDataGridRowItem();
                row4.RowLabel = Resources.MsgSamplingCycleLabel;


                foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                {
                    var item = new MASDataGridItem();
                    // Shown with three decimals; for example, a sampling cycle of 0.5 ms appears
                    // as "0.500".
                    item.DisplayValue = columnData.MASFileData.WaveGraphics.SamplingCycleMsec.ToString("F3");
                    row4.MASDataGridItems.Add(item);
                }
                // The sampling-cycle row is fixed row 3.
                this.MASDataGridRowItems.Insert(3, row4);
            }

            {
                var row = new MASDataGridRowItem();
                row.RowLabel = Resources.MsgOvershootLabel;

                foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                {
                    var item = new MASDataGridItem();
                    item.DisplayValue = columnData.MASFileData.WaveGraphics.OvershootValue;
                    row.MASDataGridItems.Add(item);
                }
                // Inserted at index 4, after the four rows above, so parameter rows begin at index
                // 5.
                this.MASDataGridRowItems.Insert(4, row);
            }

            // Column-building and visibility callbacks run only after all rows exist, so the view
            // sees a complete row set.
            if (this.InitDataGridColumnsAction != null)
                this.InitDataGridColumnsAction();
            if (this.ChangeDataGridColumnsVisibilityAction != null)
                this.ChangeDataGridColumnsVisibilityAction();
        }

        /// <summary>
        /// Builds an ordinary row with one enabled, non-differing cell per column.
        /// </summary>
        private MASDataGridRowItem CreateRowItemForNormalParameter(ParametersConfig paramConfig)
        {
            MASDataGridRowItem rowItem = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
            rowItem.RowLabel = paramConfig.Label;
            
            foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                var item1 = new MASDataGridItem();
                item1.Enables = true;
                item1.Diff = false;
                // Each column's value comes from its own file's parameters, not from the amp's.
                var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);
                if (par == null)
                {
                    item1.DisplayValue = "-";
                }
                else
                {
                    item1.DisplayValue = par.DisplayValueString;
                }
                rowItem.MASDataGridItems.Add(item1);
            }
            return rowItem;
        }

        /// <summary>
        /// Builds a row that applies to one motor type. A column's cell is filled and enabled only
        /// when that column's (9, 0) display value equals the integer value of the given type.
        /// </summary>
        private MASDataGridRowItem CreateRowItemForLimitedParameter(ParametersConfig paramConfig, ConvertibleParameter.MotorType type)
        {
            MASDataGridRowItem rowItem = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
            rowItem.RowLabel = paramConfig.Label;
            
            foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
            {
                var item1 = new MASDataGridItem();
                item1.Enables = true;
                var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);
                if (par == null)
                {
                    item1.DisplayValue = "-";
                }
                else
                {
                    // A column without (9, 0) falls into the blank, disabled branch.
                    var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);

                    // Comparison skips any row containing a disabled cell, because
                    // CheckEnableParameter requires every cell to be enabled.
                    if (dispPar != null && dispPar.DisplayValue == (int)type)
                    {
                        item1.DisplayValue = par.DisplayValueString;
                        item1.Enables = true;
                    }
                    else
                    {
                        // A blank, disabled cell marks a column whose motor type does not match; a
                        // missing parameter shows "-" but stays enabled.
                        item1.DisplayValue = string.Empty;
                        item1.Enables = false;
                    }
                }
                rowItem.MASDataGridItems.Add(item1);
            }
            return rowItem;
        }

        /// <summary>
        /// existsLinear, existsRotary and existsVCM receive exists_0_1, exists_2 and exists_VCM.
        /// Each returned row repeats the parameter's Assort and No with a type-specific label, and
        /// its cells are enabled only for the (9, 0) values that row covers.
        /// </summary>
        private List<MASDataGridRowItem> CreateRowItemForConvertibleParameter(ParametersConfig paramConfig, ConvertibleParameter convertibleParameter,bool existsLinear, bool existsRotary, bool existsVCM)
        {
            var ret = new List<MASDataGridRowItem>();
            // For LinearEqualVCM, one row covers (9, 0) values 0, 1 and 3, and a separate rotary
            // row covers value 2.
            if (convertibleParameter.Type == ConvertibleParameter.ConvertibleType.LinearEqualVCM)
            {
                // For example, visible columns with (9, 0) values 1 and 3 produce only this row,
                // with both of those cells filled and enabled and no rotary row.
                if (existsLinear || existsVCM)
                {
                    var rowItemLinear = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
                    rowItemLinear.RowLabel = convertibleParameter.GetConvertibleLabel(ConvertibleParameter.MotorType.Linear);

                    foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                    {
                        var item1 = new MASDataGridItem();
                        var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);

                        if (par == null)
                        {
                            item1.DisplayValue = "-";
                        }
                        else
                        {
                            var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);

                            // Values 0, 1 and 3 share this row; any other value, or a missing (9,
                            // 0), leaves the cell blank and disabled.
                            if (dispPar != null && (dispPar.DisplayValue == 0 || dispPar.DisplayValue == 1 || dispPar.DisplayValue == 3))
                            {
                                item1.DisplayValue = par.DisplayValueString;
                                item1.Enables = true;
                            }
                            else
                            {
                                item1.DisplayValue = string.Empty;
                                item1.Enables = false;
                            }
                        }

                        rowItemLinear.MASDataGridItems.Add(item1);
                    }
                    ret.Add(rowItemLinear);
                }

                // The rotary row is added only when some visible column has (9, 0) equal to 2.
                if (existsRotary)
                {
                    var rowItemRotary = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
                    rowItemRotary.RowLabel = convertibleParameter.GetConvertibleLabel(ConvertibleParameter.MotorType.Rotary);

                    foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                    {
                        var item2 = new MASDataGridItem();
                        var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);


                        if (par == null)
                        {
                            item2.DisplayValue = "-";
                        }
                        else
                        {
                            var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);

                            // Only (9, 0) value 2 is shown in the rotary row.
                            if (dispPar != null && dispPar.DisplayValue == 2)
                            {
                                item2.DisplayValue = par.DisplayValueString;
                                item2.Enables = true;
                            }
                            else
                            {
                                item2.DisplayValue = string.Empty;
                                item2.Enables = false;
                            }
                        }

                        rowItemRotary.MASDataGridItems.Add(item2);
                    }

                    ret.Add(rowItemRotary);
                }

                return ret;
            }

            // For LinearAndRotary, the grouping changes: values 0, 1 and 2 share the
            // linear-labelled row, and value 3 gets its own VCM row.
            if (convertibleParameter.Type == ConvertibleParameter.ConvertibleType.LinearAndRotary)
            {
                // Added when any visible column has (9, 0) value 0, 1 or 2.
                if (existsLinear || existsRotary)
                {
                    var rowItemLinear = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
                    rowItemLinear.RowLabel = convertibleParameter.GetConvertibleLabel(ConvertibleParameter.MotorType.Linear);

                    foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                    {
                        var item1 = new MASDataGridItem();
                        var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);

                        if (par == null)
                        {
                            item1.DisplayValue = "-";
                        }
                        else
                        {
                            var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);

                            // Unlike the LinearEqualVCM case, value 2 is included here and value 3
                            // is excluded.
                            if (dispPar != null && (dispPar.DisplayValue == 0 || dispPar.DisplayValue == 1 || dispPar.DisplayValue == 2))
                            {
                                item1.DisplayValue = par.DisplayValueString;
                                item1.Enables = true;
                            }
                            else
                            {
                                item1.DisplayValue = string.Empty;
                                item1.Enables = false;
                            }
                        }

                        rowItemLinear.MASDataGridItems.Add(item1);
                    }
                    ret.Add(rowItemLinear);
                }

                // The VCM row is added only when some visible column has (9, 0) equal to 3.
                if (existsVCM)
                {
                    var rowItemVCM = new MASDataGridRowItem(paramConfig.Assort, paramConfig.No);
                    rowItemVCM.RowLabel = convertibleParameter.GetConvertibleLabel(ConvertibleParameter.MotorType.VCM);

                    foreach (var columnData in MotorAutoSetupManager.Instance.ColumnDataSourceList)
                    {
                        var item2 = new MASDataGridItem();
                        var par = columnData.MASFileData.Parameters.GetParameter(paramConfig.Assort, paramConfig.No);


                        if (par == null)
                        {
                            item2.DisplayValue = "-";
                        }
                        else
                        {
                            var dispPar = columnData.MASFileData.Parameters.GetParameter(9, 0);

                            if (dispPar != null && dispPar.DisplayValue == 3)
                            {
                                item2.DisplayValue = par.DisplayValueString;
                                item2.Enables = true;
                            }
                            else
                            {
                                item2.DisplayValue = string.Empty;
                                item2.Enables = false;
                            }
                        }

                        rowItemVCM.MASDataGridItems.Add(item2);
                    }


                    ret.Add(rowItemVCM);
                }

                return ret;
            }

            // Any other convertible type yields an empty list, so that parameter gets no row at
            // all.
            return ret;
        }


        /// <summary>DataGridのCompareColumnタイトル押下時アクション。</summary>
        private void CompareColumnCommandExecute()
        {
            // Re-applies the current IsCompareCheck value to every row.
            UpdateParameterDifferFlags(this.IsCompareCheck);
        }

        #region Compareフラグ更新関連
        /// <summary>
        /// Parameterの差分フラグを更新する
        /// </summary>
        /// <param name="compFlag">差分表示するかどうか</param>
        private void UpdateParameterDifferFlags(bool compFlag)
        {
            // With comparison on, only rows whose cells are all enabled are compared; rows with a
            // disabled cell keep their current Diff values. With comparison off, every Diff is
            // cleared.
            if (compFlag)
            {
                foreach (var dataRowIndex in MASDataGridRowItems)
                {
                    if (CheckEnableParameter(dataRowIndex.MASDataGridItems))
                    {
                        CompareParameters(dataRowIndex.MASDataGridItems);
                    }
                }
            }
            else
            {
                foreach (var dataRowIndex in MASDataGridRowItems)
                {
                    NoneDiffParameters(dataRowIndex.MASDataGridItems);
                }
            }
        }

        /// <summary>
        /// DataGridの列の値を比較し、差分がある場合は差分フラグを立てる。
        /// </summary>
        /// <param name="items"></param>
        private void CompareParameters(ObservableCollection<MASDataGridItem> items)
        {
            // Counts the cells equal to the first cell's text; if that count is short of the
            // total, the row differs. For example, "10", "10", "12" gives 2 of 3, so all three
            // cells get Diff true. An empty row gives 0 of 0 and no difference.
            var difference = items.Count(x => x.DisplayValue == items[0].DisplayValue) != items.Count;
            // The whole row is flagged at once, not just the cells that differ.
            foreach (MASDataGridItem item in items)
            {
                item.Diff = difference;
            }
        }

        /// <summary>
        /// EnablesのboolがすべてTrueのときにTrueを返す関数
        /// </summary>
        /// <param name="items"></param>
        private bool CheckEnableParameter(ObservableCollection<MASDataGridItem> items)
        {
            // Returns false at the first disabled cell; an empty row counts as fully enabled.
            foreach (MASDataGridItem item in items)
            {
                if (item.Enables == false)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// 差分判定を行わない時すべてのDiffフラグをFalseにする
        /// </summary>
        /// <param name="items"></param>
        private void NoneDiffParameters(ObservableCollection<MASDataGridItem> items)
        {
            // Used when comparison is off, so that no highlight from an earlier comparison
            // remains.
            foreach (MASDataGridItem item in items)
            {
                item.Diff = false;
            }
        }
        #endregion
    }
}
