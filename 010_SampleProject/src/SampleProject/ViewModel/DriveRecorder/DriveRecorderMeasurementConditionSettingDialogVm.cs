/*
 * Dialog view model that lets the user move wave graph items between a list of available items and
 * a list of items to measure, then confirm the choice. The constructor fills the available list
 * from the servo amp and moves the initially measured IDs across. The two double-click commands
 * move the selected entry between the lists at an ID-ordered position, enforcing channel limits
 * and the fixed items, and recompute the sampling count after each move. ApplyCommand sets
 * DialogResult and closes the dialog.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.DriveRecorder
{
    public class DriveRecorderMeasurementConditionSettingDialogVm : DialogVmBase
    {
        /// <summary>
        /// Lower and upper bounds on the sampling count: shown in SamplingRange and used as the two
        /// extremes chosen by UpdateA7SamplingNum.
        /// </summary>
        private const int SamplingRangeMin = 1024;
        private const int SamplingRangeMax = 4096;

        /// <summary>
        /// Active window captured at construction and passed as owner to every message dialog; it
        /// is null if no window was active then.
        /// </summary>
        private readonly System.Windows.Window window;
        /// <summary>
        /// Analog channel capacity read from the amp's measurement parameters; the channel-limit
        /// check in ExecuteWaveGrahItemsDoubleClickCommand is based on it.
        /// </summary>
        private readonly int analogChMax;
        private readonly int digitalChMax;
        private readonly List<int> fixMeasureItems;
        private WaveGraphItemInfo selectedWaveGraphItem;
        private WaveGraphItemInfo selectedMeasurementGraphItem;
        private int samplingNum;

        /// <summary>
        /// Pairs a display name with its wave graph item. The same instance is moved between the
        /// two collections, so IndexOf and Remove match it by reference.
        /// </summary>
        public class WaveGraphItemInfo : ViewModelBase
        {
            /// <summary>
            /// Initializes a new instance of the <see cref="WaveGraphItemInfo"/> class.
            /// </summary>
            public WaveGraphItemInfo(string displayName, WaveGraphItem waveGraphItem)
            {
                this.DisplayName = displayName;
                this.WaveGraphItem = waveGraphItem;
            }

            /// <summary>
            /// 表示物
            /// </summary>
            public string DisplayName { get; set; }

            /// <summary>
            /// 波形項目情報
            /// </summary>
            public WaveGraphItem WaveGraphItem { get; set; }
        }

        /// <summary>
        /// 現在波形項目一覧
        /// </summary>
        public ObservableCollection<WaveGraphItemInfo> WaveGraphItemInfos { get; set; } = new ObservableCollection<WaveGraphItemInfo>();

        /// <summary>
        /// 計測条件項目一覧
        /// </summary>
        public ObservableCollection<WaveGraphItemInfo> MeasurementGraphItemInfos { get; set; } = new ObservableCollection<WaveGraphItemInfo>();

        public DriveRecorderMeasurementConditionSettingDialogVm(ServoAmp amp, IEnumerable<int> measureItems, IEnumerable<int> fixMeasureItems = null, bool isAnalogOnly = false)
        {
            window = System.Windows.Application.Current.Windows.OfType<System.Windows.Window>().SingleOrDefault(w => w.IsActive);

            this.WaveGrahItemsDoubleClickCommand = new DelegateCommand(this.ExecuteWaveGrahItemsDoubleClickCommand);
            this.DeleteDoubleClickCommand = new DelegateCommand(this.ExecuteDeleteDoubleClickCommand);
            this.DeleteMeasurementGraphItemCommand = new DelegateCommand(this.ExecuteDeleteMeasurementGraphItem, this.CanDeleteMeasurementGraphItem);
            this.ApplyCommand = new DelegateCommand(this.ExecuteApplyCommand);

            this.analogChMax = amp.DriveRecorder.WaveGraphicParameter.MeasurementParameter.ChNum;
            this.digitalChMax = 16;

            foreach (var waveGraphItem in amp.WaveGraphItems)
            {
                if (waveGraphItem.IsInternalUse == false || (fixMeasureItems != null && fixMeasureItems.Contains(waveGraphItem.Id)))
                {
                    // When isAnalogOnly is true, digital items are left out of the available list.
                    if (!isAnalogOnly || !waveGraphItem.IsDigital)
                    {
                        // The name is looked up with the first child's setting parameters and
                        // MotorType.Linear, so the amp must have at least one child.
                        var name = PanatermManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, waveGraphItem.Id, amp.Childs[0].SettingParameters, MotorType.Linear);
                        WaveGraphItemInfos.Add(new WaveGraphItemInfo(name, waveGraphItem));
                    }
                }
            }

            // Initial measurement order follows measureItems rather than ID order. An ID absent
            // from the available list (filtered out above, or a repeat already moved) is skipped.
            foreach (var itemId in measureItems)
            {
                //現在波形から解析波形へ移動
                var info = WaveGraphItemInfos.FirstOrDefault(x => x.WaveGraphItem.Id == itemId);
                if (info != null)
                {
                    MeasurementGraphItemInfos.Add(info);
                    WaveGraphItemInfos.Remove(info);
                }
            }

            // Computed once here; the initial sampling count is also set regardless of this flag.
            this.IsA7Amp = !amp.IsA6;
            UpdateA7SamplingNum();

            // A null argument becomes an empty list, so later Contains calls need no null check.
            this.fixMeasureItems = fixMeasureItems?.ToList() ?? new List<int>();
        }

        /// <summary>
        /// ダイアログタイトル
        /// </summary>
        public string Title => Resources.MeasureItemEdit;

        /// <summary>
        /// ダイアログ結果
        /// </summary>
        public bool DialogResult { get; set; }

        /// <summary>
        /// 現在波形選択理項目
        /// </summary>
        public WaveGraphItemInfo SelectedWaveGraphItem
        {
            get { return selectedWaveGraphItem; }
            set
            {
                // Selecting in one list clears the other, so at most one selection exists and the
                // delete command's state is re-evaluated.
                selectedWaveGraphItem = value;
                selectedMeasurementGraphItem = null;
                this.DetailDescription = value == null ? string.Empty : value.WaveGraphItem.Detail;
                OnPropertyChanged(() => this.SelectedWaveGraphItem);
                OnPropertyChanged(() => this.SelectedMeasurementGraphItem);
                // DetailDescription has a plain setter, so its change is announced here
                // explicitly.
                OnPropertyChanged(() => this.DetailDescription);
                DeleteMeasurementGraphItemCommand.RaiseCanExecuteChanged();
            }
        }

        /// <summary>
        /// 計測条件項目
        /// </summary>
        public ObservableCollection<WaveGraphItem> MeasurementGraphItems
        {
            // A new collection is built on every read, holding the items in the measurement list's
            // current order. Changing it does not affect the dialog.
            get
            {
                var retVal = new ObservableCollection<WaveGraphItem>();

                foreach (var info in this.MeasurementGraphItemInfos)
                {
                    retVal.Add(info.WaveGraphItem);
                }

                return retVal;
            }
        }

        /// <summary>
        /// 計測条件項目選択理項目
        /// </summary>
        public WaveGraphItemInfo SelectedMeasurementGraphItem
        {
            get { return selectedMeasurementGraphItem; }
            set
            {
                // Mirror of SelectedWaveGraphItem: selecting a measurement entry clears the
                // available-list selection.
                selectedWaveGraphItem = null;
                selectedMeasurementGraphItem = value;
                this.DetailDescription = value == null ? string.Empty : value.WaveGraphItem.Detail;
                OnPropertyChanged(() => this.SelectedWaveGraphItem);
                OnPropertyChanged(() => this.SelectedMeasurementGraphItem);
                OnPropertyChanged(() => this.DetailDescription);
                DeleteMeasurementGraphItemCommand.RaiseCanExecuteChanged();
            }
        }

        /// <summary>
        /// GraphItemInfoをダブルクリックした際のコマンド
        /// </summary>
        public DelegateCommand WaveGrahItemsDoubleClickCommand { get; private set; }

        /// <summary>
        /// 取込みアイテム削除コマンド
        /// </summary>
        public DelegateCommand DeleteMeasurementGraphItemCommand { get; private set; }

        /// <summary>
        /// 選択波形項目に移動するコマンド
        /// </summary>
        public DelegateCommand DeleteDoubleClickCommand { get; private set; }

        /// <summary>
        /// 設定反映
        /// </summary>
        public DelegateCommand ApplyCommand { get; private set; }

        /// <summary>
        /// サンプリング数
        /// </summary>
        public int SamplingNum
        {
            get
            {
                return this.samplingNum;
            }

            set
            {
                this.samplingNum = value;
                OnPropertyChanged(() => this.SamplingNum);
            }
        }

        /// <summary>
        /// A7軸かどうか
        /// </summary>
        public bool IsA7Amp
        {
            get;
        }

        /// <summary>
        /// 波形項目詳細情報
        /// </summary>
        public string DetailDescription
        {
            get; set;
        }

        /// <summary>
        /// サンプリング数
        /// </summary>
        public string SamplingRange => string.Format(Resources.SamplingRange, SamplingRangeMin, SamplingRangeMax);



        /// <summary>
        /// Executes the wave grah items double click command.
        /// </summary>
        private void ExecuteWaveGrahItemsDoubleClickCommand()
        {
            // Channel check. With no digital item measured yet, the total count is compared to
            // analogChMax, so 3 analog items plus a first digital still fit when analogChMax is 4.
            // Once a digital item is present, all digital items share one channel. Adding analog
            // is then refused when analog count is at least analogChMax - 1 (3 of 4). Adding
            // digital is refused when 16 digital items are already present.
            if (SelectedWaveGraphItem == null)
            {
                return;
            }

            var goOverMaxItemCount = false;
            if (this.MeasurementGraphItemInfos.Count(x => x.WaveGraphItem.IsDigital) == 0)
            {
                goOverMaxItemCount = this.MeasurementGraphItemInfos.Count >= this.analogChMax;
            }
            else if (!this.SelectedWaveGraphItem.WaveGraphItem.IsDigital)
            {
                if (this.MeasurementGraphItemInfos.Count(x => !x.WaveGraphItem.IsDigital) >= (this.analogChMax - 1))
                {
                    goOverMaxItemCount = true;
                }
            }
            else
            {
                if (this.MeasurementGraphItemInfos.Count(x => x.WaveGraphItem.IsDigital) >= this.digitalChMax)
                {
                    goOverMaxItemCount = true;
                }
            }

            if (goOverMaxItemCount)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgErrorOverMeasurementItemCount, window);
                return;
            }

            // 移動先の位置を算出
            var nextInfo = this.MeasurementGraphItemInfos.Where(info => info.WaveGraphItem.Id > this.SelectedWaveGraphItem.WaveGraphItem.Id).FirstOrDefault();

            if (nextInfo == null)
            {
                this.MeasurementGraphItemInfos.Add(this.SelectedWaveGraphItem);
            }
            else
            {
                int index = this.MeasurementGraphItemInfos.IndexOf(nextInfo);
                this.MeasurementGraphItemInfos.Insert(index, this.SelectedWaveGraphItem);
            }

            this.WaveGraphItemInfos.Remove(this.SelectedWaveGraphItem);
            // Clearing the selection also refreshes the detail text and the delete command's
            // state. The sampling count is then recomputed for the new item mix.
            this.SelectedWaveGraphItem = null;
            UpdateA7SamplingNum();
        }

        /// <summary>
        /// Executes the delete double click command.
        /// </summary>
        private void ExecuteDeleteDoubleClickCommand()
        {
            // Double-clicking shares the delete logic, including its checks, because the command's
            // CanExecute does not guard this path.
            this.ExecuteDeleteMeasurementGraphItem();
        }

        /// <summary>
        /// Executes the delete graph item command.
        /// </summary>
        private void ExecuteDeleteMeasurementGraphItem()
        {
            if (this.SelectedMeasurementGraphItem == null)
            {
                return;
            }

            // The measurement list may never become empty, so its last entry cannot be removed.
            if (this.MeasurementGraphItemInfos.Count == 1)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgErrorNeedWaveMeasuremetItem, this.window);
                return;
            }

            // Fixed items stay measured. CanDeleteMeasurementGraphItem disables the button, but
            // this check also covers the double-click path.
            if (this.fixMeasureItems.Contains(this.SelectedMeasurementGraphItem.WaveGraphItem.Id))
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgErrMustTuningParameter, this.window);
                return;
            }

            // 移動先の位置を算出
            var nextInfo = this.WaveGraphItemInfos.Where(x => x.WaveGraphItem.Id > this.SelectedMeasurementGraphItem.WaveGraphItem.Id).FirstOrDefault();
            if (nextInfo != null)
            {
                int index = this.WaveGraphItemInfos.IndexOf(nextInfo);
                this.WaveGraphItemInfos.Insert(index, this.SelectedMeasurementGraphItem);
            }
            else
            {
                this.WaveGraphItemInfos.Add(this.SelectedMeasurementGraphItem);
            }

            this.MeasurementGraphItemInfos.Remove(this.SelectedMeasurementGraphItem);
            this.SelectedMeasurementGraphItem = null;
            UpdateA7SamplingNum();
        }

        /// <summary>
        /// If the delete graph item command is available.
        /// </summary>
        /// <returns>If the delete grah item command is available.</returns>
        private bool CanDeleteMeasurementGraphItem()
        {
            // Enabled only when a measurement entry is selected and it is not one of the fixed
            // items.
            return this.SelectedMeasurementGraphItem != null && !this.fixMeasureItems.Contains(this.SelectedMeasurementGraphItem.WaveGraphItem.Id);
        }

        /// <summary>
        /// Executes the apply command.
        /// </summary>
        private void ExecuteApplyCommand()
        {
            // DialogResult must be set before closing so the caller can read it afterwards.
            this.DialogResult = true;
            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// A7軸サンプリング数更新
        /// </summary>
        private void UpdateA7SamplingNum()
        {
            // Counts channels in use: one per analog item, plus one shared channel if any digital
            // item is measured.
            var analogCount = 0;
            var hasDigital = false;
            foreach (var info in this.MeasurementGraphItemInfos)
            {
                if (info.WaveGraphItem.IsDigital)
                {
                    hasDigital = true;
                    continue;
                }

                ++analogCount;
            }
            if (hasDigital)
            {
                ++analogCount;
            }

            // Fewer channels allow more samples. Example: 2 analog items plus 3 digital items
            // count as 3 channels, giving 2048. One channel gives the maximum, and 0 or 4 and more
            // give the minimum of 1024.
            switch (analogCount)
            {
                case 1:
                    this.SamplingNum = SamplingRangeMax;
                    break;
                case 2:
                case 3:
                    this.SamplingNum = 2048;
                    break;
                default:
                    this.SamplingNum = SamplingRangeMin;
                    break;
            }
        }
    }
}
