/*
 * Drives a dialog that compares the saved parameter sets of two frequency measurements side by
 * side and can copy one measurement's parameters onto an edited servo amplifier. The constructor
 * keeps only the measurements that carry parameters and puts an "unselected" placeholder at index
 * 0. It then restores earlier combo box choices from a tuple of display names and an amp PIN.
 * Changing either selected index, the diff-only flag or the object mode rebuilds the grid through
 * UpdateParameterDataGridRow, which lines up both parameter lists by id. Closing the dialog or
 * pressing OK writes the current choices back into BackupComboItems in the same tuple shape the
 * constructor reads.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Linear;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.Logs;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Linq.Expressions;
using System.Runtime.CompilerServices;
using System.Security.Permissions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using static SampleProject.Model.Device.SeriesInfo;
using static SampleProject.Model.WaveGraphic.WaveGraphicData;

namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    /// <summary>
    /// ParameterCompareFFTDialogVm
    /// </summary>
    public class ParameterCompareFFTDialogVm : DialogVmBase
    {
        #region Variables

        /// <summary>
        /// When true the copy area is collapsed; set by the constructor and again by
        /// PropetyChange_Visibility, which also raises the change for IsVisibleCopyArea.
        /// </summary>
        private bool isGainTuning;

        /// <summary>
        /// Index into Datas for the first column of the comparison; 0 is the placeholder entry and
        /// so means nothing is selected.
        /// </summary>
        private int firstSelectedIndex;

        /// <summary>
        /// Index into Datas for the second column; when both this and the first index are 0 the
        /// grid is left empty.
        /// </summary>
        private int secondSelectedIndex;

        /// <summary>
        /// Feeds IsEnableCopyCommand: copying counts as enabled for any value except 0, the
        /// placeholder slot.
        /// </summary>
        private int copySrcDataIndex;

        /// <summary>
        /// When true, rows without a difference are dropped at the end of each rebuild.
        /// </summary>
        private bool isDisplayOnlyDiffRows;

        /// <summary>
        /// When true, parameters whose definition has object code "-" are removed and rows are
        /// sorted by object index.
        /// </summary>
        private bool isDisplayObjectMode;

        /// <summary>
        /// Target of the copy; ExecuteCopyCommand writes its first child's display parameters, and
        /// its system-type parameters also decide which ids the grid hides outside maker mode.
        /// </summary>
        private ServoAmp selectedCopyDestAmp;

        /// <summary>
        /// Source measurement for the copy; its parameters are matched to the destination's by Id
        /// and Name.
        /// </summary>
        private FrequencyData selectedCopySrcData;

        /// <summary>
        /// Store Combobox item
        /// </summary>
        private (string first, string second, string copySrc, string copyDest) backupComboItems = default;

        #endregion Variables

        #region Property

        /// <summary>
        /// Title
        /// </summary>
        public string Title => Resources.TitleParameterCompareFftDialog;

        /// <summary>
        /// OK command対応
        /// </summary>
        public DelegateCommand OkCommand { get; }

        /// <summary>
        /// copy command対応
        /// </summary>
        public DelegateCommand CopyCommand { get; }

        /// <summary>
        /// edit device list
        /// </summary>
        public List<ServoAmp> Amps => SampleProject.Model.Managers.PanatermManager.Instance.EditDevices;

        /// <summary>
        /// copy destination amp選択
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
        /// contains Copy src data
        /// </summary>
        public FrequencyData SelectedCopySrcData
        {
            get => selectedCopySrcData;
            set
            {
                selectedCopySrcData = value;
                OnPropertyChanged(() => SelectedCopySrcData);
            }
        }

        /// <summary>
        /// Plot data list
        /// </summary>
        public List<FrequencyData> Datas { get; }

        /// <summary>
        /// First parameter list
        /// </summary>
        public ObservableCollection<ParameterDataGridRowItemForMeasurementPage> Parameters { get; private set; } = new ObservableCollection<ParameterDataGridRowItemForMeasurementPage>();

        /// <summary>
        /// Select index of first data
        /// </summary>
        public int FirstSelectedIndex
        {
            get => firstSelectedIndex;
            set
            {
                firstSelectedIndex = value;
                // Every assignment, even of the same value, rebuilds the whole grid before the
                // index change is raised.
                UpdateParameterDataGridRow();
                OnPropertyChanged(() => FirstSelectedIndex);
            }
        }

        /// <summary>
        /// Select index of second data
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
        /// Select index of copy data
        /// </summary>
        public int CopySrcDataIndex
        {
            get => copySrcDataIndex;
            set
            {
                copySrcDataIndex = value;
                OnPropertyChanged(() => CopySrcDataIndex);
                // The enable flag is derived from this index, so its change is raised here as
                // well.
                OnPropertyChanged(() => IsEnableCopyCommand);
            }
        }

        /// <summary>
        /// Display only diff rows or display all
        /// </summary>
        public bool IsDisplayOnlyDiffRows
        {
            get => isDisplayOnlyDiffRows;
            set
            {
                isDisplayOnlyDiffRows = value;
                // Rebuilding applies or removes the diff filter at the end of
                // UpdateParameterDataGridRow.
                UpdateParameterDataGridRow();
            }
        }

        /// <summary>
        /// Display object mode
        /// </summary>
        public bool IsDisplayObjectMode
        {
            get { return isDisplayObjectMode; }
            set
            {
                isDisplayObjectMode = value;
                OnPropertyChanged(() => IsDisplayObjectMode);
                // Object mode changes both which parameters are kept and the sort order, so the
                // rows must be rebuilt.
                UpdateParameterDataGridRow();
            }
        }

        /// <summary>
        /// Copy Command of the validity flag
        /// </summary>
        public bool IsEnableCopyCommand => CopySrcDataIndex != 0;

        /// <summary>
        /// Visibility judgment process
        /// </summary>
        public Visibility IsVisibleCopyArea
        {
            get
            {
                // called from model gain tuning (do not display copy area)
                if (isGainTuning == true) return Visibility.Collapsed;

                // default is display
                return Visibility.Visible;
            }
        }

        /// <summary>
        /// Store combo box item
        /// </summary>
        public (string first, string second, string copySrc, string copyDest) BackupComboItems
        {
            // Same tuple shape as the constructor's backupCombo argument: display names of the
            // first, second and copy source measurements and the PIN of the copy destination amp;
            // null entries are skipped on restore.
            get => backupComboItems;
            set => backupComboItems = value;
        }

        #endregion Property

        #region Constructor

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="datas"></param>
        /// <param name="backupCombo">Store combobox item</param>
        public ParameterCompareFFTDialogVm(List<FrequencyData> datas, (string first, string second, string copySrc, string copyDest) backupCombo, bool isGainTuning = false)
        {
            this.isGainTuning = isGainTuning;
            OkCommand = new DelegateCommand(ExecuteOkCommand);
            CopyCommand = new DelegateCommand(ExecuteCopyCommand);

            // Only measurements with at least one parameter are offered, since an empty one would
            // add no rows.
            Datas = new List<FrequencyData>();
            foreach (FrequencyData data in datas)
            {
                if (data.Parameters.Count != 0)
                {
                    Datas.Add(data);
                }
            }
            // Placeholder with id -1 and "Invalid" product strings; it is inserted after the
            // filter, so it is always at index 0, and index 0 means "not selected" throughout the
            // class.
            Datas.Insert(0, new FrequencyData(WaveGraphicData.DataType.MonitorSignal, -1, Resources.MonitorSignalUnselectedLabel, DateTime.Now, "Invalid", "Invalid"));

            // Must run after Datas is complete, because restoring selections looks names up in it.
            InitComboBoxItem(backupCombo);
        }

        #endregion Constructor

        #region Event

        /// <summary>
        /// Update visibility of copy area
        /// </summary>
        /// <param name="isCalledGainTuning"></param>
        public void PropetyChange_Visibility(bool isCalledGainTuning = false)
        {
            isGainTuning = isCalledGainTuning;
            // IsVisibleCopyArea is computed, so its change has to be raised by hand after the flag
            // is set.
            OnPropertyChanged(() => IsVisibleCopyArea);
        }

        /// <summary>
        /// Closing
        /// </summary>
        /// <param name="closeReason">End reason</param>
        /// <returns>Whether to cancel the closing process.False can be closed without canceling the closing process.Trueが渡されるとクローズ処理をキャ ンセルする</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Store Combobox state
            this.backupComboItems = (
                Datas[FirstSelectedIndex].DisplayName,
                Datas[SecondSelectedIndex].DisplayName,
                SelectedCopySrcData.DisplayName,
                SelectedCopyDestAmp?.PIN);

            // Returns false, so closing is never cancelled; the selections are stored first so
            // they outlive the window.
            return false;
        }

        /// <summary>
        /// Initialize select box
        /// </summary>
        /// <param name="cmb"></param>
        private void InitComboBoxItem((string first, string second, string copySrc, string copyDest) cmb)
        {
            // With both indices 0 at this point, the rebuild this assignment triggers leaves the
            // grid empty.
            this.FirstSelectedIndex = 0;
            // Starts the copy source on the placeholder, so Closing and ExecuteOkCommand have a
            // DisplayName to read even if nothing is restored.
            this.SelectedCopySrcData = Datas[FirstSelectedIndex];

            // display amp name at frequency measurement page
            if (Amps.Count > 0)
            {
                // Default destination is the first edited device; a restored PIN below may replace
                // it.
                this.SelectedCopyDestAmp = Amps[0];
            }

            if (cmb.first != null)
            {
                // Choices are restored by display name rather than by position, so a saved choice
                // follows its measurement even if the list order differs.
                int index = Datas.FindIndex(x => x.DisplayName.Equals(cmb.first));
                // A name no longer present falls back to 0, the placeholder.
                FirstSelectedIndex = (index != -1) ? index : 0;
            }

            if (cmb.second != null)
            {
                int index = Datas.FindIndex(x => x.DisplayName.Equals(cmb.second));
                SecondSelectedIndex = (index != -1) ? index : 0;
            }

            if (cmb.copySrc != null)
            {
                FrequencyData fdata = Datas.FirstOrDefault(x => x.DisplayName.Equals(cmb.copySrc));
                // An unmatched source name falls back to the placeholder entry.
                SelectedCopySrcData = (fdata != null) ? fdata : Datas[0];
            }

            if (cmb.copyDest != null)
            {
                ServoAmp copyAmp = Amps.FirstOrDefault(x => x.PIN.Equals(cmb.copyDest));
                // An unknown PIN keeps the default amp chosen above.
                SelectedCopyDestAmp = (copyAmp != null) ? copyAmp : SelectedCopyDestAmp;
            }

            // Rebuilds once more now that the copy destination is final, since outside maker mode
            // its system parameters decide which ids are hidden.
            UpdateParameterDataGridRow();

            // No data bind. Need manual change
            OnPropertyChanged(() => FirstSelectedIndex);
            OnPropertyChanged(() => SecondSelectedIndex);
            OnPropertyChanged(() => CopySrcDataIndex);
            OnPropertyChanged(() => SelectedCopyDestAmp);
        }

        /// <summary>
        /// OKButton click event process
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteOkCommand(object obj)
        {
            // Store Combobox state
            this.backupComboItems = (
                Datas[FirstSelectedIndex].DisplayName,
                Datas[SecondSelectedIndex].DisplayName,
                SelectedCopySrcData.DisplayName,
                SelectedCopyDestAmp?.PIN);

            // Selections are saved as in Closing before the window is closed.
            CloseDialogWindow(this);
        }

        /// <summary>
        /// Copy Button click event process
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteCopyCommand(object obj)
        {
            bool isOutOfRange = false;
            bool changed = false;

            // The source series comes from the measurement's amp product id, the destination
            // series from the amp's product number; a mismatch needs the user's confirmation.
            string srcSeriesName = SampleProject.Model.Device.SeriesInfo.Instance.GetSeriesName(SelectedCopySrcData.AmpProductId);
            string destSeriesName = SampleProject.Model.Device.SeriesInfo.Instance.GetSeriesName(this.selectedCopyDestAmp.ProductNo);
            // The currently active window becomes the owner of every message box shown below.
            var owner = System.Windows.Application.Current.Windows.OfType<System.Windows.Window>().SingleOrDefault(w => w.IsActive);
            if (srcSeriesName != destSeriesName)
            {
                // Any answer other than Yes aborts before a parameter is touched.
                if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgConfirmCopyToAnotherSeries, owner) != MessageBoxResult.Yes)
                {
                    return;
                }
            }

            // copy all of system (category 1) parameter from src to dest
            foreach (Parameter ampPara in selectedCopyDestAmp.Childs[0].DisplayParameters)
            {
                // A source parameter matches only when both Id and Name agree; equal values are
                // skipped and never count as changed.
                LightParameter param = SelectedCopySrcData.Parameters.Where(s => s.Id == ampPara.Id && s.Name == ampPara.Name).FirstOrDefault();
                if (param != null && ampPara.Value != param.Value)
                {
                    // need to check min max range
                    long newValue = param.Value;

                    // Offline amps receive the source value even when out of range, with only the
                    // flag set; online amps get it clamped to Max or Min. For example, with Min 0,
                    // Max 100 and a source of 150, offline writes 150 and online writes 100, and
                    // both set the flag.
                    if (this.selectedCopyDestAmp.IsOfflineMode)
                    {
                        if (ampPara.Max < newValue)
                        {
                            isOutOfRange = true;
                        }
                        else if (ampPara.Min > newValue)
                        {
                            isOutOfRange = true;
                        }
                    }
                    else
                    {
                        // check upper
                        if (ampPara.Max < newValue)
                        {
                            newValue = ampPara.Max;
                            isOutOfRange = true;
                        }

                        // check lower
                        else if (ampPara.Min > newValue)
                        {
                            newValue = ampPara.Min;
                            isOutOfRange = true;
                        }
                    }

                    // A clamped write still counts as a change: if the amp already holds 100 and
                    // the source is 150, the online write leaves 100 but changed is set.
                    ampPara.Value = newValue;
                    changed = true;
                }
            }
            // Three outcomes: something changed within range, something changed with at least one
            // value out of range, or nothing differed.
            if (changed == true)
            {
                if (isOutOfRange == false)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgPresetParameterCopy, owner);
                }
                else
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgParameterCopiedAndOutOfRange, owner);
                }
            }
            else
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgErrorNoDifferenceParameter, owner);
            }
        }

        /// <summary>
        /// Update data grid rows
        /// </summary>
        private void UpdateParameterDataGridRow()
        {
            try
            {
                // Cleared first, so an exception further down leaves the grid empty.
                this.Parameters.Clear();

                var parameterRows = new List<ParameterDataGridRowItemForMeasurementPage>();
                // Works on copies so the RemoveAll calls below do not alter the measurements' own
                // lists.
                var allFirstParameters = new List<LightParameter>(Datas[FirstSelectedIndex].Parameters);
                var allSecondParameters = new List<LightParameter>(Datas[SecondSelectedIndex].Parameters);
                string firstProductId = Datas[FirstSelectedIndex].AmpProductId;
                string secondProductId = Datas[SecondSelectedIndex].AmpProductId;
                // Each side is described by the parameter and object database of its own product
                // id; a missing lookup becomes an empty list.
                var firsParameterDefinitions = SampleProject.Model.Managers.PanatermManager.Instance.GetParameterDB(firstProductId) ?? new List<Parameter>();
                var secondParameterDefinitions = SampleProject.Model.Managers.PanatermManager.Instance.GetParameterDB(secondProductId) ?? new List<Parameter> { };
                var firsObjectDefinitions = SampleProject.Model.Managers.PanatermManager.Instance.GetObjects(firstProductId) ?? new List<EtherCATObject>();
                var secondObjectDefinitions = SampleProject.Model.Managers.PanatermManager.Instance.GetObjects(secondProductId) ?? new List<EtherCATObject>();

                // remove not match system sets from parameters 
                if (SampleProject.Model.Managers.PanatermManager.Instance.IsMakerMode == false)
                {
                    // get system categoty parameter definition
                    var systemParameterDefinitions = SelectedCopyDestAmp?.Childs[0].DisplayParameters.Where(v => v.ParameterType == ParameterType.SYSTEM).ToList()
                        ?? SampleProject.Model.Managers.PanatermManager.Instance.EditDevices[0].Childs[0].DisplayParameters.Where(v => v.ParameterType == ParameterType.SYSTEM).ToList();

                    // Outside maker mode every system-type parameter id is removed from both
                    // sides. The definitions come from the copy destination amp, or from the first
                    // edited device when none is selected.
                    foreach (var param in systemParameterDefinitions)
                    {
                        allFirstParameters.RemoveAll(p => p.Id == param.Id);
                        allSecondParameters.RemoveAll(p => p.Id == param.Id);
                    }
                }

                // Both sides on the placeholder: the grid stays empty, having just been cleared.
                if (FirstSelectedIndex == 0 && SecondSelectedIndex == 0)
                {
                    OnPropertyChanged(() => this.Parameters);
                    return;
                }

                if (this.IsDisplayObjectMode == true)
                {
                    // Each side is filtered with its own definitions, dropping ids whose object
                    // code is "-".
                    foreach (var param in firsParameterDefinitions.Where(x => x.ObjectCode == "-").ToList())
                    {
                        allFirstParameters.RemoveAll(x => x.Id == param.Id);
                    }

                    foreach (var param in secondParameterDefinitions.Where(x => x.ObjectCode == "-").ToList())
                    {
                        allSecondParameters.RemoveAll(x => x.Id == param.Id);
                    }
                }

                // The initial 15 is overwritten in every branch; the bound becomes the highest
                // assortment on the side or sides that still have parameters.
                int maxAssortment = 15;
                if (allFirstParameters.Count == 0)
                {
                    maxAssortment = allSecondParameters.Max(p => p.Assrotment);
                }
                else if (allSecondParameters.Count == 0)
                {
                    // displayed by index. only need to check the first one
                    maxAssortment = allFirstParameters.Max(p => p.Assrotment);
                }
                else
                {
                    maxAssortment = Math.Max(allFirstParameters.Max(p => p.Assrotment), allSecondParameters.Max(p => p.Assrotment));
                }

                // get id list
                List<int> ids = new List<int>();
                // Candidate ids cover assortments 0 to maxAssortment and numbers 0 to 0x7F, that
                // is 128 per assortment; with maxAssortment 2 that gives 384 ids. Rows therefore
                // follow assortment then number, and a parameter outside this range gets no row.
                for (int ass = 0; ass <= maxAssortment; ass++)
                {
                    for (int no = 0; no <= 0x7F; no++)
                    {
                        ids.Add(Parameter.GetId(ass, no));
                    }
                }

                foreach (var id in ids)
                {
                    LightParameter firstParam = allFirstParameters.Where(p => p.Id == id).FirstOrDefault();
                    LightParameter secondParam = allSecondParameters.Where(p => p.Id == id).FirstOrDefault();

                    // skip if both are null
                    if (firstParam == null && secondParam == null) continue;

                    // Present only on the second side: a placeholder clone built from the second
                    // parameter fills the first column, and the row uses the second side's view
                    // info.
                    if (firstParam == null)
                    {
                        LightParameter firstClone = new LightParameter(secondParam.Id, secondParam.Assrotment, secondParam.No, secondParam.Unit, secondParam.Name, true, true);

                        // get for secondView parameter info
                        var viewParams = new ViewParameterInfo(secondParam, secondParameterDefinitions, secondObjectDefinitions, isDisplayObjectIndex: IsDisplayObjectMode);
                        parameterRows.Add(new ParameterDataGridRowItemForMeasurementPage(viewParams.Name, viewParams.Assrotment, viewParams.No, viewParams.ObjectIndex, secondParam.Unit, firstClone, secondParam));
                    }
                    else if (secondParam == null)
                    {
                        // Present only on the first side: the clone fills the second column, and
                        // the row uses the first side's view info.
                        LightParameter firstClone = new LightParameter(firstParam.Id, firstParam.Assrotment, firstParam.No, firstParam.Unit, firstParam.Name, true, true);

                        // get for firstView parameter info
                        var viewParams = new ViewParameterInfo(firstParam, firsParameterDefinitions, firsObjectDefinitions, isDisplayObjectIndex: IsDisplayObjectMode);
                        parameterRows.Add(new ParameterDataGridRowItemForMeasurementPage(viewParams.Name, viewParams.Assrotment, viewParams.No, viewParams.ObjectIndex, firstParam.Unit, firstParam, firstClone));
                    }
                    else
                    {
                        // get for firstView and secondView parameter info
                        var firstViewParams = new ViewParameterInfo(firstParam, firsParameterDefinitions, firsObjectDefinitions, isDisplayObjectIndex: IsDisplayObjectMode);
                        var secondViewParams = new ViewParameterInfo(secondParam, secondParameterDefinitions, secondObjectDefinitions, isDisplayObjectIndex: IsDisplayObjectMode);

                        // check both parameter are same param
                        if (ParameterCompareUtility.IsViewSameLine(firstViewParams, firstParam, secondViewParams, secondParam))
                        {
                            // use the second object index when the first has none
                            if (firstViewParams.ObjectIndex == FontIcon.Minus && secondViewParams.ObjectIndex != FontIcon.Minus)
                            {
                                // Borrows the second side's object index when the first shows
                                // none, so the shared row still carries an object index for
                                // display and sorting.
                                firstViewParams.ObjectIndex = secondViewParams.ObjectIndex;
                            }

                            // this parameter exists both of first, second list
                            parameterRows.Add(new ParameterDataGridRowItemForMeasurementPage(firstViewParams.Name, firstViewParams.Assrotment, firstViewParams.No, firstViewParams.ObjectIndex, firstParam.Unit, firstParam, secondParam));
                        }
                        else
                        {
                            // real value is second view parameter
                            LightParameter secondClone = new LightParameter(secondParam.Id, secondParam.Assrotment, secondParam.No, secondParam.Unit, secondViewParams.Name, true, true);
                            // When the two do not describe the same line, each gets its own row
                            // paired with a clone; the second side's row is added before the first
                            // side's.
                            parameterRows.Add(new ParameterDataGridRowItemForMeasurementPage(secondViewParams.Name, secondViewParams.Assrotment, secondViewParams.No, secondViewParams.ObjectIndex, secondParam.Unit, secondClone, secondParam));

                            // real value is first view parameter
                            LightParameter firstClone = new LightParameter(firstParam.Id, firstParam.Assrotment, firstParam.No, firstParam.Unit, firstViewParams.Name, true, true);
                            parameterRows.Add(new ParameterDataGridRowItemForMeasurementPage(firstViewParams.Name, firstViewParams.Assrotment, firstViewParams.No, firstViewParams.ObjectIndex, firstParam.Unit, firstParam, firstClone));
                        }
                    }
                }

                if (IsDisplayObjectMode == true)
                {
                    // In object mode rows are reordered by object index, then assortment and
                    // number; otherwise they keep the id order built above.
                    parameterRows = parameterRows
                        .OrderBy(x => x.ObjectIndex)
                        .ThenBy(x => x.Assortment)
                        .ThenBy(x => x.No)
                        .ToList();
                }

                // Walks backwards so removing a row does not shift the indices still to be
                // visited.
                for (int i = parameterRows.Count - 1; i >= 0; i--)
                {
                    // Empty display values are shown as Resources.Undefined.
                    if (string.IsNullOrEmpty(parameterRows[i].First?.DisplayValue))
                    {
                        parameterRows[i].First.DisplayValue = Resources.Undefined;
                    }
                    if (string.IsNullOrEmpty(parameterRows[i].Second?.DisplayValue))
                    {
                        parameterRows[i].Second.DisplayValue = Resources.Undefined;
                    }

                    // With the diff filter on, rows whose two sides show no difference are
                    // removed.
                    if (IsDisplayOnlyDiffRows == true && parameterRows[i].ExistDiff == false)
                    {
                        parameterRows.Remove(parameterRows[i]);
                    }
                }
                // A new collection replaces the cleared one, so the explicit change notification
                // below is what makes the grid pick up the rows.
                this.Parameters = new ObservableCollection<ParameterDataGridRowItemForMeasurementPage>(parameterRows);
                OnPropertyChanged(() => this.Parameters);
            }
            catch (Exception ex)
            {
                // A failure is only logged with its message; the grid keeps its state, normally
                // empty after the Clear above.
                SampleProject.Model.Logs.P7Log.Print(P7LogTypes.Exception, ex.Message);
            }
        }

        /// <summary>
        /// Update linear parameter
        /// </summary>
        /// <param name="parameterList">before convert paramters</param>
        /// <returns></returns>
        private List<LightParameter> UpdateLinearParameter(List<LightParameter> parameterList)
        {
            // The motor type comes from the destination amp's first child; Unknown marks an amp
            // that is not linear.
            MotorType type = this.SelectedCopyDestAmp.Childs[0].LinearAmpType;
            if (type == MotorType.Unknown)
            {
                // not linear amp, return as raw with no change
                return parameterList;
            }

            // The result is a new list, so the caller's list is not resized; the entries it
            // renames are the ones taken from parameterList.
            var resultList = new List<LightParameter>(parameterList);
            // Definitions are looked up by the amp's product number and the motor type cast to a
            // byte; a null result leaves names and units unchanged.
            var motorTypeParamDef = SampleProject.Model.Managers.PanatermManager.Instance.GetMotorTypeParameterDB(this.SelectedCopyDestAmp.ProductNo, (byte)type);
            if (motorTypeParamDef != null)
            {
                // replace name and units by linear motor
                foreach (var cache in motorTypeParamDef)
                {
                    // Each definition's Id picks the first matching entry, whose Name and Unit are
                    // then replaced; definitions with no match are ignored.
                    var item = resultList.Where(p => p.Id == cache.Id)?.FirstOrDefault();
                    if (item != null)
                    {
                        item.Name = cache.Name;
                        item.Unit = cache.Unit;
                    }
                }
            }
            return resultList;
        }
        #endregion Event
    }
}
