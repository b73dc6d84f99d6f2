/*
 * Builds a side-by-side view of the parameters stored in two waveform data sets, and lets the user
 * copy one data set's parameters onto a servo amp. The constructor keeps only data sets that have
 * parameters and puts a placeholder "unselected" entry at index 0. It then restores the previous
 * combo selections from a backup tuple. Changing either selected index, the diff-only flag or the
 * object-mode flag rebuilds the Parameters rows through UpdateParameterDataGridRow. OK and Closing
 * write the current selections back into BackupComboItems as display names and a PIN, so the
 * caller can pass them to a later dialog instance.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.FrequencyCharacteristic;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
#pragma warning disable //非推奨の警告を無視する（VisualStudioには警告は出ない）

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    ///     パラメータ比較ダイアログViewModel
    /// </summary>
    public class ParameterCompareDialogVm : DialogVmBase
    {
        /// <summary>
        /// When true, IsVisibleCopyArea collapses the copy controls; it is set by the constructor
        /// and can be changed later through PropetyChange_Visibility.
        /// </summary>
        private bool isGainTuning;
        private int firstSelectedIndex;
        private int secondSelectedIndex;
        /// <summary>
        /// Only feeds IsEnableCopyCommand; the copy itself reads SelectedCopySrcData, not this
        /// index.
        /// </summary>
        private int copySrcDataIndex;
        private bool isDisplayOnlyDiffRows;
        private bool isDisplayObjectMode;
        private ServoAmp selectedCopyDestAmp;
        private WaveGraphicData selectedCopySrcData;
        /// <summary>
        /// Holds the display names of the two compared data sets, the display name of the copy
        /// source and the PIN of the copy destination. Storing names rather than indexes lets them
        /// be matched against a list whose order or contents have changed.
        /// </summary>
        private (string dataCombo1, string dataCombo2, string copySrcCmb, string copyDestCmb) backupComboItems;

        /// <summary>
        ///     パラメータ一覧
        /// </summary>
        public ObservableCollection<ParameterDataGridRowItemForMeasurementPage> Parameters { get; private set; } = new ObservableCollection<ParameterDataGridRowItemForMeasurementPage>();

        /// <summary>
        ///     コンストラクタ
        /// </summary>
        /// <param name="datas">データリスト</param> 
        public ParameterCompareDialogVm(List<WaveGraphicData> datas, (string dataCombo1, string dataCombo2, string copySrcCmb, string copyDestCmb) backupCombo, bool isGainTuning = false)
        {
            this.isGainTuning = isGainTuning;

            // コマンドを初期化
            OkCommand = new DelegateCommand((ExecuteOkCommand));
            CopyCommand = new DelegateCommand(ExecuteCopyCommand);

            // A new list is filled, so neither the filter below nor the placeholder insert changes
            // the caller's list.
            Datas = new List<WaveGraphicData>();
            // ディスプレイ表示用の波形データに対しデータを代入
            //"未選択"はパラメータ0個である認識して使わない
            foreach (var data in datas)
            {
                if (data.Parameters.Count == 0)
                {
                    continue;
                }
                Datas.Add(data);
            }

            // 未選択を先頭に追加
            Datas.Insert(0, new WaveGraphicData(WaveGraphicData.DataType.File, -1, Resources.MonitorSignalUnselectedLabel, DateTime.Now, 0, "Invalid", 0));

            // Must run after Datas is complete, because it indexes Datas and searches it by
            // display name. The first index assignment inside it already rebuilds the rows, and
            // that rebuild reads Datas at secondSelectedIndex, which is still 0 and therefore
            // valid.
            InitComboBoxItem(backupCombo);
        }

        /// <summary>
        ///     タイトルを取得します
        /// </summary>
        public string Title => Resources.TitleParameterCompareDialog;

        /// <summary>
        ///     OKボタン押下時のコマンドを取得
        /// </summary>
        public DelegateCommand OkCommand { get; }

        /// <summary>
        ///     コピーボタン押下時のコマンドを取得
        /// </summary>
        public DelegateCommand CopyCommand { get; }

        /// <summary>
        ///     サーボアンプ
        /// </summary>
        public List<ServoAmp> Amps => WelvarexManager.Instance.EditDevices;

        /// <summary>
        ///     コピー先のアンプを設定する
        /// </summary>
        public ServoAmp SelectedCopyDestAmp
        {
            get => selectedCopyDestAmp;
            set 
            { 
                selectedCopyDestAmp = value;
                OnPropertyChanged(() => SelectedCopyDestAmp);
            } 
        }

        /// <summary>
        ///     コピー元のデータを設定する
        /// </summary>
        public WaveGraphicData SelectedCopySrcData
        {
            get => selectedCopySrcData;
            set
            { 
                selectedCopySrcData = value;
                OnPropertyChanged(() => SelectedCopySrcData);
            }
        }

        /// <summary>
        ///     波形データリスト
        /// </summary>
        public List<WaveGraphicData> Datas { get; }

        /// <summary>
        ///     選択インデックス(1軸目)
        /// </summary>
        public int FirstSelectedIndex
        {
            get => firstSelectedIndex;
            set
            {
                firstSelectedIndex = value;
                // The rows are rebuilt before the change notification, so bindings see the new
                // index together with its rows. An index outside Datas fails inside
                // UpdateParameterDataGridRow, where it is only logged.
                UpdateParameterDataGridRow();
                OnPropertyChanged(() => FirstSelectedIndex);
            }
        }

        /// <summary>
        ///     選択インデックス(2軸目)
        /// </summary>
        public int SecondSelectedIndex
        {
            get => secondSelectedIndex;
            set
            {
                secondSelectedIndex = value;
                UpdateParameterDataGridRow();
                OnPropertyChanged(() => SecondSelectedIndex);
            }
        }

        /// <summary>
        ///     コピー元波形リストインデックス
        /// </summary>
        public int CopySrcDataIndex
        {
            get => copySrcDataIndex;
            set
            {
                copySrcDataIndex = value;
                OnPropertyChanged(() => CopySrcDataIndex);
                // IsEnableCopyCommand is computed from this index, so its notification must be
                // raised here as well.
                OnPropertyChanged(() => IsEnableCopyCommand);
            }
        }

        /// <summary>
        ///     Diffのみ表示するかのフラグ
        /// </summary>
        public bool IsDisplayOnlyDiffRows
        {
            get => isDisplayOnlyDiffRows;
            set
            {
                isDisplayOnlyDiffRows = value;
                // Only the rows are refreshed; no change notification is raised for the flag
                // itself.
                UpdateParameterDataGridRow();
            }
        }

        /// <summary>
        /// In object mode, parameters whose database entry has ObjectCode "-" are dropped, and the
        /// rows are sorted by object index.
        /// </summary>
        public bool IsDisplayObjectMode
        {
            get => isDisplayObjectMode;
            set
            {
                isDisplayObjectMode = value;
                OnPropertyChanged(() => IsDisplayObjectMode);
                UpdateParameterDataGridRow();
            }
        }

        /// <summary>
        ///     コピーボタンが有効かどうか
        /// </summary>
        public bool IsEnableCopyCommand => CopySrcDataIndex != 0;

        /// <summary>
        /// Collapsed in gain tuning mode, otherwise visible; it is re-read when
        /// PropetyChange_Visibility raises its notification.
        /// </summary>
        public Visibility IsVisibleCopyArea => isGainTuning ? Visibility.Collapsed : Visibility.Visible;

        public (string dataCombo1, string dataCombo2, string copySrcCmb, string copyDestCmb) BackupComboItems
        {
            get => backupComboItems;

            set
            {
                backupComboItems = value;
            }
        }

        /// <summary>
        /// Switches gain tuning mode on an existing instance and notifies the bound copy area,
        /// because IsVisibleCopyArea is a computed property that raises no notification on its own.
        /// </summary>
        public void PropetyChange_Visibility(bool isCalledGainTuning = false)
        {
            this.isGainTuning = isCalledGainTuning;
            OnPropertyChanged(() => IsVisibleCopyArea);
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Records the selections in the same way as ExecuteOkCommand. If there is no
            // destination amp, the null-conditional stores a null PIN.
            backupComboItems = (Datas[FirstSelectedIndex].DisplayName, Datas[SecondSelectedIndex].DisplayName, SelectedCopySrcData.DisplayName, SelectedCopyDestAmp?.PIN);
            return false;
        }

        /// <summary>
        ///     コンボボックスアイテム初期化
        /// </summary>
        private void InitComboBoxItem((string dataCombo1, string dataCombo2, string copySrcCmb, string copyDestCmb) cmb)
        {
            // 値を初期化する
            FirstSelectedIndex = 0;
            // The copy source starts at the placeholder entry, Datas[0].
            SelectedCopySrcData = Datas[FirstSelectedIndex];

            if (Amps.Count > 0)
            {
                // With no amps, SelectedCopyDestAmp stays null. Closing and OK then store no
                // destination PIN.
                SelectedCopyDestAmp = Amps[0];
            }

            // 前回選択した波形をセット
            if (cmb.dataCombo1 != null)
            {
                // The first entry whose DisplayName matches wins, and an unmatched name falls back
                // to the placeholder. For example, a backup "DataA" that now sits at index 3 gives
                // FirstSelectedIndex = 3.
                int index = Datas.FindIndex(x => x.DisplayName.Equals(cmb.dataCombo1));
                FirstSelectedIndex = index != -1 ? index : 0;
            }
            if (cmb.dataCombo2 != null)
            {
                int index = Datas.FindIndex(x => x.DisplayName.Equals(cmb.dataCombo2));
                // If no name was backed up, SecondSelectedIndex keeps its default of 0, the
                // placeholder.
                SecondSelectedIndex = index != -1 ? index : 0;
            }
            if (cmb.copySrcCmb != null)
            {
                var indexed = Datas.FirstOrDefault(x => x.DisplayName.Equals(cmb.copySrcCmb));
                // An unmatched name falls back to the placeholder entry.
                SelectedCopySrcData = indexed ?? Datas[0];
            }
            if (cmb.copyDestCmb != null)
            {
                var indexed = Amps.FirstOrDefault(x => x.PIN.Equals(cmb.copyDestCmb));
                // An unmatched PIN keeps the current amp, which is Amps[0], or null when there are
                // no amps.
                SelectedCopyDestAmp = indexed ?? SelectedCopyDestAmp;
            }

            // This explicit rebuild is needed because the system-parameter filter reads
            // SelectedCopyDestAmp. The earlier rebuilds triggered by the index setters may have
            // run before the destination amp was set.
            UpdateParameterDataGridRow();
            OnPropertyChanged(() => FirstSelectedIndex);
            OnPropertyChanged(() => SecondSelectedIndex);
            OnPropertyChanged(() => CopySrcDataIndex);
            OnPropertyChanged(() => SelectedCopyDestAmp);
        }

        /// <summary>
        ///     OKボタンクリック時のメソッドを取得
        /// </summary>
        /// <param name="obj">イベント引数</param>
        private void ExecuteOkCommand(object obj)
        {
            // Captures the selections before CloseDialogWindow runs, so the tuple is ready when
            // the caller reads BackupComboItems.
            backupComboItems = (Datas[FirstSelectedIndex].DisplayName, Datas[SecondSelectedIndex].DisplayName, SelectedCopySrcData.DisplayName, SelectedCopyDestAmp?.PIN);
            CloseDialogWindow.Invoke(this);
        }

        /// <summary>
        ///     コピーボタンクリック時のメソッドを取得
        /// </summary>
        /// <param name="obj">イベント引数</param>
        private void ExecuteCopyCommand(object obj)
        {
            // Compares the series of the source data's product id with the destination amp's
            // product number. When they differ, any answer other than Yes cancels the copy.
            string vm1Name = SeriesInfo.Instance.GetSeriesName(SelectedCopySrcData.AmpProductId);
            string vm2Name = SeriesInfo.Instance.GetSeriesName(selectedCopyDestAmp.ProductNo);

            // The active window is used as the owner of the message dialogs; SingleOrDefault
            // yields null when no window is active.
            Window MsgWindow = Application.Current.Windows.OfType<Window>().Where(w => w.IsActive).SingleOrDefault();

            if (vm1Name != vm2Name)
            {
                var diagType = MessageDialog.MessageTypes.YesNo;
                if (MessageDialog.ShowDialog(diagType, Resources.MsgConfirmCopyToAnotherSeries, MsgWindow) != MessageBoxResult.Yes)
                {
                    return;
                }
            }

            bool isRangeOver = false;
            // A true result means parameters were copied, and isRangeOver then chooses between the
            // plain success message and the out-of-range message. A false result shows the
            // no-difference message.
            if (selectedCopyDestAmp.CopyToDisplayParameter(SelectedCopySrcData, out isRangeOver))
            {
                if (!isRangeOver)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgParameterCopy, MsgWindow);
                }
                else
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgParameterCopiedAndOutOfRange, MsgWindow);
                }
            }
            else
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorNoDifferenceParameter, MsgWindow);
            }
        }

        /// <summary>
        ///     パラメータビュー行を更新します
        /// </summary>
        private void UpdateParameterDataGridRow()
        {
            try
            {
                // The old rows are cleared first, so any exception below leaves an empty grid
                // rather than stale rows.
                Parameters.Clear();
                var rows = new List<ParameterDataGridRowItemForMeasurementPage>();

                // Copies are made so that the RemoveAll calls below do not alter the data sets'
                // own parameter lists.
                var paramList1 = new List<WaveGraphicData.LightParameter>(Datas[FirstSelectedIndex].Parameters);
                var paramList2 = new List<WaveGraphicData.LightParameter>(Datas[SecondSelectedIndex].Parameters);

                string productId1 = Datas[FirstSelectedIndex].AmpProductId;
                string productId2 = Datas[SecondSelectedIndex].AmpProductId;
                // A missing parameter database or object list becomes an empty list, so
                // ViewParameterInfo always receives a list.
                var paramDbList1 = WelvarexManager.Instance.GetParameterDB(productId1) ?? new List<Parameter>();
                var paramDbList2 = WelvarexManager.Instance.GetParameterDB(productId2) ?? new List<Parameter>();

                var objList1 = WelvarexManager.Instance.GetObjects(productId1) ?? new List<EtherCATObject>();
                var objList2 = WelvarexManager.Instance.GetObjects(productId2) ?? new List<EtherCATObject>();

                //メーカーモード以外ではシステムパラメータを比較対象から除外する
                if (!WelvarexManager.Instance.IsMakerMode)
                {
                    // The IDs of the SYSTEM-type parameters are taken from the first child of the
                    // destination amp. With no destination amp, they come from the first edit
                    // device. Those IDs are removed from both sides.
                    var paramList = SelectedCopyDestAmp?.Childs[0].DisplayParameters.Where(v => v.ParameterType == ParameterType.SYSTEM).ToList() ?? WelvarexManager.Instance.EditDevices[0].Childs[0].DisplayParameters.Where(v => v.ParameterType == ParameterType.SYSTEM).ToList();
                    foreach (var v in paramList)
                    {
                        paramList1.RemoveAll(p => p.Id == v.Id);
                        paramList2.RemoveAll(p => p.Id == v.Id);
                    }
                }

                if (IsDisplayObjectMode)
                {
                    // Parameters whose database entry has ObjectCode "-" are removed, each side
                    // using its own product's database.
                    foreach (var param in paramDbList1.Where(x => x.ObjectCode == "-").ToList())
                    {
                        paramList1.RemoveAll(x => x.Id == param.Id);
                    }

                    foreach (var param in paramDbList2.Where(x => x.ObjectCode == "-").ToList())
                    {
                        paramList2.RemoveAll(x => x.Id == param.Id);
                    }
                }

                //両方とも未選択の場合は行を表示しない
                if ((FirstSelectedIndex == 0) && (SecondSelectedIndex == 0))
                {
                    // Parameters was cleared above, so this notification shows an empty grid.
                    OnPropertyChanged(() => Parameters);
                    return;
                }

                //orderByはしたくない。元のパラメータの順番通りのままに並べ替えを用いて表示したい
                int maxAssortment = 15;
                // maxAssortment becomes the highest Assrotment over the non-empty lists; for
                // example, maxima of 3 and 5 give 5. The initial 15 is always overwritten.
                if (paramList1.Count == 0)
                {
                    maxAssortment = paramList2.Max(p => p.Assrotment);
                }
                else if (paramList2.Count == 0)
                {
                    maxAssortment = paramList1.Max(p => p.Assrotment);
                }
                else
                {
                    maxAssortment = Math.Max(paramList1.Max(p => p.Assrotment), paramList2.Max(p => p.Assrotment));
                }

                var idList = new List<int>();
                // Generates candidate IDs for each assortment from 0 to maxAssortment and each
                // number from 0 to 0x7F, which is 128 per assortment; with a maximum of 5 that
                // makes 768 IDs. Walking them in this order keeps the rows in parameter order
                // without any sorting.
                for (int i = 00; i <= maxAssortment; i++)
                {
                    for (int k = 0; k <= 0x7F; k++)
                    {
                        idList.Add(Parameter.GetId(i, k));
                    }
                }

                foreach (int id in idList)
                {
                    // Only the first parameter with a given ID is used on each side, so each ID
                    // yields one row, or two rows in the split case below.
                    var p1 = paramList1.FirstOrDefault(p => p.Id == id);
                    var p2 = paramList2.FirstOrDefault(p => p.Id == id);
                    if (p1 != null || p2 != null)
                    {
                        //片方が空であれば他方も空に出す。
                        if (p1 == null)
                        {
                            // When only the second data set has this ID, the first column gets a
                            // LightParameter built from p2's fields with both flags true, and the
                            // labels come from p2's own database and objects.
                            var param1 = new WaveGraphicData.LightParameter(p2.Id, p2.Assrotment, p2.No, p2.Unit, p2.Name, true, true);

                            var info = new ViewParameterInfo(p2, paramDbList2, objList2, IsDisplayObjectMode);
                            rows.Add(new ParameterDataGridRowItemForMeasurementPage(info.Name, info.Assrotment, info.No, info.ObjectIndex, p2.Unit, param1, p2));
                        }
                        else if (p2 == null)
                        {
                            // The mirror of the case above: only the first data set has this ID,
                            // so p1's fields fill the second column.
                            var param2 = new WaveGraphicData.LightParameter(p1.Id, p1.Assrotment, p1.No, p1.Unit, p1.Name, true, true);

                            var info = new ViewParameterInfo(p1, paramDbList1, objList1, IsDisplayObjectMode);
                            rows.Add(new ParameterDataGridRowItemForMeasurementPage(info.Name, info.Assrotment, info.No, info.ObjectIndex, p1.Unit, p1, param2));

                        }
                        else
                        {
                            var info1 = new ViewParameterInfo(p1, paramDbList1, objList1, IsDisplayObjectMode);
                            var info2 = new ViewParameterInfo(p2, paramDbList2, objList2, IsDisplayObjectMode);

                            //片方の表示（objなしとありの時）が同じ場合
                            if (ParameterCompareUtility.IsViewSameLine(info1, p1, info2, p2))
                            {
                                // If only side 1 shows the Minus icon for its object index, side
                                // 2's object index is used instead, so the shared row keeps the
                                // real index.
                                if(info1.ObjectIndex == FontIcon.Minus && info2.ObjectIndex != FontIcon.Minus)
                                {
                                    info1.ObjectIndex = info2.ObjectIndex;
                                }
                                rows.Add(new ParameterDataGridRowItemForMeasurementPage(info1.Name, info1.Assrotment, info1.No, info1.ObjectIndex, p1.Unit, p1, p2));
                            }
                            else
                            {
                                // In the split case, each row holds one real parameter and a
                                // LightParameter copy of it labelled with that side's own name.
                                // The side-2 row is added before the side-1 row.
                                var p12 = new WaveGraphicData.LightParameter(p2.Id, p2.Assrotment, p2.No, p2.Unit, info2.Name, true, true);
                                rows.Add(new ParameterDataGridRowItemForMeasurementPage(info2.Name, info2.Assrotment, info2.No, info2.ObjectIndex, p2.Unit, p12, p2));

                                var p21 = new WaveGraphicData.LightParameter(p1.Id, p1.Assrotment, p1.No, p1.Unit, info1.Name, true, true);
                                rows.Add(new ParameterDataGridRowItemForMeasurementPage(info1.Name, info1.Assrotment, info1.No, info1.ObjectIndex, p1.Unit, p1, p21));
                            }
                        }
                    }
                }

                if (IsDisplayObjectMode)
                {
                    // Object mode orders rows by ObjectIndex, then Assortment, then No; otherwise
                    // the ID walk order above is kept.
                    rows = rows.OrderBy(x => x.ObjectIndex).ThenBy(x => x.Assortment).ThenBy(x => x.No).ToList();
                }

                //名称が空欄だった場合未定義表記
                for (int i = rows.Count - 1; i >= 0; i--)
                {
                    // The loop runs backwards so that Remove does not shift rows that are still to
                    // be visited. An empty DisplayValue on either side is shown as Undefined.
                    if (string.IsNullOrEmpty(rows[i].First?.DisplayValue))
                    {
                        rows[i].First.DisplayValue = Resources.Undefined;
                    }
                    if (string.IsNullOrEmpty(rows[i].Second?.DisplayValue))
                    {
                        rows[i].Second.DisplayValue = Resources.Undefined;
                    }
                    // In diff-only mode, rows whose ExistDiff is false are dropped after their
                    // labels are filled.
                    if (IsDisplayOnlyDiffRows && (!rows[i].ExistDiff))
                    {
                        rows.Remove(rows[i]);
                    }
                }
                // A new collection replaces the old one, so the notification is needed for the
                // grid to bind to it.
                Parameters = new ObservableCollection<ParameterDataGridRowItemForMeasurementPage>(rows);
                OnPropertyChanged(() => Parameters);
            }
            catch (Exception ex)
            {
                // Any exception is only logged, and Parameters keeps the contents it had when the
                // exception occurred, which is the cleared list.
                P7Log.Print(P7LogTypes.Exception, ex.Message);
            }
        }
    }
}
