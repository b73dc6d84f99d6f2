/*
 * Edits which waveform items a servo amp measures, using two lists: the available items and the
 * chosen measurement items. Double-clicking moves an item between the lists, and each list is kept
 * ordered by item Id. Adding an item is checked against the analog and digital channel limits.
 * Removing an item is refused for the last remaining item and for items fixed during auto tuning.
 * After every move, UpdateA7SamplingNum derives the sampling count from the channels in use.
 * ApplyCommand sets DialogResult, and MeasurementGraphItems then provides the chosen items.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;

using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 波形グラフ測定条件の設定ダイアログビューモデル
    /// </summary>
    public class MeasurementConditionSettingDialogVm : DialogVmBase
    {
        /// <summary>
        /// 測定項目情報クラス
        /// </summary>
        public class WaveGraphItemInfo : ViewModelBase
        {
            /// <summary>
            /// 表示名
            /// </summary>
            public string DisplayName
            {
                get;
                set;
            }

            /// <summary>
            /// 測定項目情報
            /// </summary>
            public WaveGraphItem WaveGraphItem
            {
                get;
                set;
            }

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="displayName">表示名</param>
            /// <param name="waveGraphItem">測定項目情報</param>
            public WaveGraphItemInfo(string displayName, WaveGraphItem waveGraphItem)
            {
                this.DisplayName = displayName;
                this.WaveGraphItem = waveGraphItem;
            }
        }

        /// <summary>
        /// サンプリング回数範囲 最小
        /// </summary>
        private const int SamplingRangeMin = 1024;

        /// <summary>
        /// サンプリング回数範囲 最大
        /// </summary>
        private const int SamplingRangeMax = 8192;

        /// <summary>
        /// アナログの最大チャネル数
        /// </summary>
        private readonly int analogChMax;

        /// <summary>
        /// デジタルの最大チャネル数
        /// </summary>
        private readonly int digitalChMax;

        /// <summary>
        /// オートチューニング中に追加された波形項目
        /// </summary>
        private readonly List<int> fixMeasureItems;

        /// <summary>
        /// メインウィンドウ
        /// </summary>
        private readonly Window window;

        /// <summary>
        /// 測定項目リスト
        /// </summary>
        public ObservableCollection<WaveGraphItemInfo> WaveGraphItemInfos { get; set; } = new ObservableCollection<WaveGraphItemInfo>();

        /// <summary>
        /// 選択中の測定項目
        /// </summary>
        private WaveGraphItemInfo selectedWaveGraphItem;

        /// <summary>
        /// 選択中の測定項目
        /// </summary>
        public WaveGraphItemInfo SelectedWaveGraphItem
        {
            get
            {
                return this.selectedWaveGraphItem;
            }
            set
            {
                // The backing field of the other selection is cleared directly rather than through
                // its property, which avoids the two setters calling each other. Both selections
                // are then notified.
                this.selectedWaveGraphItem = value;
                this.selectedMeasurementGraphItem = null;
                // DetailDescription has no notification of its own, so it is notified by hand
                // below.
                this.DetailDescription = value == null ? string.Empty : value.WaveGraphItem.Detail;

                this.OnPropertyChanged(() => this.SelectedWaveGraphItem);
                this.OnPropertyChanged(() => this.SelectedMeasurementGraphItem);
                this.OnPropertyChanged(() => this.DetailDescription);
                this.DeleteMeasurementGraphItemCommand.RaiseCanExecuteChanged();
            }
        }

        /// <summary>
        /// 波形測定項目リスト
        /// </summary>
        public ObservableCollection<WaveGraphItemInfo> MeasurementGraphItemInfos { get; set; } = new ObservableCollection<WaveGraphItemInfo>();

        /// <summary>
        /// 測定設定した測定項目データのリスト
        /// </summary>
        public ObservableCollection<WaveGraphItem> MeasurementGraphItems
        {
            get
            {
                // A new collection is built on each read, so changing the returned collection does
                // not affect the dialog's lists.
                var list = new ObservableCollection<WaveGraphItem>();
                foreach (var x in this.MeasurementGraphItemInfos)
                {
                    list.Add(x.WaveGraphItem);
                }

                return list;
            }
        }

        /// <summary>
        /// 選択中の波形測定項目
        /// </summary>
        private WaveGraphItemInfo selectedMeasurementGraphItem;

        /// <summary>
        /// 選択中の波形測定項目
        /// </summary>
        public WaveGraphItemInfo SelectedMeasurementGraphItem
        {
            get
            {
                return this.selectedMeasurementGraphItem;
            }
            set
            {
                this.selectedWaveGraphItem = null;
                this.selectedMeasurementGraphItem = value;
                this.DetailDescription = value == null ? string.Empty : value.WaveGraphItem.Detail;

                this.OnPropertyChanged(() => this.SelectedWaveGraphItem);
                this.OnPropertyChanged(() => this.SelectedMeasurementGraphItem);
                this.OnPropertyChanged(() => this.DetailDescription);
                this.DeleteMeasurementGraphItemCommand.RaiseCanExecuteChanged();
            }
        }

        /// <summary>
        /// 波形項目名のダブルクリックコマンド
        /// </summary>
        public DelegateCommand WaveGrahItemsDoubleClickCommand { get; private set; }

        /// <summary>
        /// 波形測定項目削除コマンド
        /// </summary>
        public DelegateCommand DeleteMeasurementGraphItemCommand { get; private set; }

        /// <summary>
        /// 削除ダブルクリックコマンド
        /// </summary>
        public DelegateCommand DeleteDoubleClickCommand { get; private set; }

        /// <summary>
        /// 適用コマンド
        /// </summary>
        public DelegateCommand ApplyCommand { get; private set; }

        /// <summary>
        /// ダイアログのタイトル
        /// </summary>
        public string Title
        {
            get
            {
                return Resources.MeasureItemEdit;
            }
        }

        /// <summary>
        /// サンプリング回数
        /// </summary>
        private int samplingNum = 0;

        /// <summary>
        /// サンプリング回数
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
                this.OnPropertyChanged(() => this.SamplingNum);
            }
        }

        /// <summary>
        /// ダイアログの戻り値
        /// </summary>
        public bool DialogResult
        {
            get;
            set;
        }

        /// <summary>
        /// A7のドライバか
        /// </summary>
        public bool IsA7Amp
        {
            get;
        }

        /// <summary>
        /// 詳細説明
        /// </summary>
        public string DetailDescription
        {
            get;
            set;
        }

        /// <summary>
        /// サンプリング回数範囲の表示用
        /// </summary>
        public string SamplingRange
        {
            get
            {
                return string.Format(Resources.SamplingRange, SamplingRangeMin, SamplingRangeMax);
            }
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp">サーボアンプ対象</param>
        /// <param name="measureItems">測定項目のIDリスト(設定している測定項目)</param>
        /// <param name="fixMeasureItems">オートチューニング中に追加された波形項目のIDリスト</param>
        /// <param name="isAnalogOnly">デジタル波形を設定させない場合はtrue</param>
        public MeasurementConditionSettingDialogVm(ServoAmp amp, IEnumerable<int> measureItems, IEnumerable<int> fixMeasureItems = null, bool isAnalogOnly = false)
        {
            // Captured once at construction; later error dialogs use this window even if another
            // one becomes active.
            this.window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
            this.WaveGrahItemsDoubleClickCommand = new DelegateCommand(this.ExecuteWaveGrahItemsDoubleClickCommand);
            this.DeleteDoubleClickCommand = new DelegateCommand(this.ExecuteDeleteDoubleClickCommand);
            this.DeleteMeasurementGraphItemCommand = new DelegateCommand(this.ExecuteDeleteMeasurementGraphItem, this.CanDeleteMeasurementGraphItem);
            this.ApplyCommand = new DelegateCommand(this.ExecuteApplyCommand);
            this.analogChMax = amp.WaveGraphicParameter.MeasurementParameter.ChNum;
            // The digital channel limit is fixed at 16, while the analog limit comes from the
            // amp's measurement parameters.
            this.digitalChMax = 16;
            foreach (var waveGraphItem in amp.WaveGraphItems)
            {
                // An item is offered if it is not for internal use, or if it is one of the fixed
                // auto tuning items. When isAnalogOnly is set, digital items are left out.
                if (!waveGraphItem.IsInternalUse ||
                    (fixMeasureItems != null && fixMeasureItems.Contains(waveGraphItem.Id)))
                {
                    if (!isAnalogOnly || waveGraphItem.IsDigital == false)
                    {
                        // The display name is resolved with the amp's first child, so the amp must
                        // have at least one entry in Childs.
                        var dispName = WelvarexManager.Instance.GetWaveGraphicMeasurementItemName(amp.ProductNo, waveGraphItem.Id, amp.Childs[0].SettingParameters, amp.Childs[0].LinearAmpType);
                        this.WaveGraphItemInfos.Add(new WaveGraphItemInfo(dispName, waveGraphItem));
                    }
                }
            }

            // Chosen IDs are moved from the available list into the measurement list in the order
            // given. An ID that was filtered out above, or that repeats, matches nothing and is
            // ignored.
            foreach (var itemId in measureItems)
            {
                var info = this.WaveGraphItemInfos.FirstOrDefault(x => x.WaveGraphItem.Id == itemId);
                if (info != null)
                {
                    this.MeasurementGraphItemInfos.Add(info);
                    this.WaveGraphItemInfos.Remove(info);
                }
            }

            this.IsA7Amp = !amp.IsA6;
            // Sets the first sampling count from the chosen items. This runs whatever the value of
            // IsA7Amp.
            this.UpdateA7SamplingNum();
            // A null argument becomes an empty list, so later Contains checks never see null.
            this.fixMeasureItems = fixMeasureItems?.ToList() ?? new List<int>();
        }

        /// <summary>
        /// WaveGrahItemsの波形名のダブルクリックイベント
        /// </summary>
        private void ExecuteWaveGrahItemsDoubleClickCommand()
        {
            if (this.SelectedWaveGraphItem == null)
            {
                return;
            }

            bool isOverCount = false;

            // All digital items together occupy one analog channel. With no digital item chosen
            // yet, any addition, digital or not, needs a free channel. With analogChMax of 4 and 3
            // analog items chosen, one more item fits, and after that nothing fits. Once a digital
            // item is chosen, a new analog item needs fewer than analogChMax - 1 analog items, and
            // a new digital item needs fewer than 16 digital items.
            if (this.MeasurementGraphItemInfos.Count(x => x.WaveGraphItem.IsDigital) == 0)
            {
                isOverCount = this.MeasurementGraphItemInfos.Count >= this.analogChMax;
            }
            else if (!this.SelectedWaveGraphItem.WaveGraphItem.IsDigital)
            {
                if (this.MeasurementGraphItemInfos.Count(x => !x.WaveGraphItem.IsDigital) >= (this.analogChMax - 1))
                {
                    isOverCount = true;
                }
            }
            else if (this.MeasurementGraphItemInfos.Count(x => x.WaveGraphItem.IsDigital) >= this.digitalChMax)
            {
                isOverCount = true;
            }

            if (isOverCount)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorOverMeasurementItemCount, this.window);
                return;
            }

            // IDが選択中の表示波形よりも大きいものの先頭を取得
            var nextSelectItem = this.MeasurementGraphItemInfos.Where(info => info.WaveGraphItem.Id > this.SelectedWaveGraphItem.WaveGraphItem.Id).FirstOrDefault();
            if (nextSelectItem == null)
            {
                this.MeasurementGraphItemInfos.Add(this.SelectedWaveGraphItem);
            }
            else
            {
                this.MeasurementGraphItemInfos.Insert(this.MeasurementGraphItemInfos.IndexOf(nextSelectItem), this.SelectedWaveGraphItem);
            }

            this.WaveGraphItemInfos.Remove(this.SelectedWaveGraphItem);

            // Clearing the selection also refreshes DetailDescription and the delete command
            // state.
            this.SelectedWaveGraphItem = null;

            this.UpdateA7SamplingNum();
        }

        /// <summary>
        /// MeasurementGraphItemsのダブルクリックイベント
        /// </summary>
        private void ExecuteDeleteDoubleClickCommand()
        {
            // The double-click path calls the delete method directly and bypasses
            // CanDeleteMeasurementGraphItem, so the method repeats the null and fixed-item checks
            // itself.
            this.ExecuteDeleteMeasurementGraphItem();
        }

        /// <summary>
        /// MeasurementGraphItemsの波形の削除イベント
        /// </summary>
        private void ExecuteDeleteMeasurementGraphItem()
        {
            if (this.SelectedMeasurementGraphItem == null)
            {
                return;
            }

            // At least one measurement item must always remain.
            if (this.MeasurementGraphItemInfos.Count == 1)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrorNeedWaveMeasuremetItem, this.window);
                return;
            }

            if (this.fixMeasureItems.Contains(this.SelectedMeasurementGraphItem.WaveGraphItem.Id))
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrMustTuningParameter, this.window);
                return;
            }

            // IDが選択中の表示波形よりも大きいものの先頭を取得
            var nextSelectItem = this.WaveGraphItemInfos.Where(x => x.WaveGraphItem.Id > this.SelectedMeasurementGraphItem.WaveGraphItem.Id).FirstOrDefault();
            if (nextSelectItem == null)
            {
                this.WaveGraphItemInfos.Add(this.SelectedMeasurementGraphItem);
            }
            else
            {
                var insertIndex = this.WaveGraphItemInfos.IndexOf(nextSelectItem);
                this.WaveGraphItemInfos.Insert(insertIndex, this.SelectedMeasurementGraphItem);
            }

            this.MeasurementGraphItemInfos.Remove(this.SelectedMeasurementGraphItem);

            this.SelectedMeasurementGraphItem = null;

            this.UpdateA7SamplingNum();
        }

        /// <summary>
        /// 波形測定項目を削除可能か
        /// </summary>
        /// <returns>削除可能ならtrue</returns>
        private bool CanDeleteMeasurementGraphItem()
        {
            // The button is disabled with no selection or for a fixed auto tuning item. The
            // selection setters call RaiseCanExecuteChanged so this is checked again.
            if (this.SelectedMeasurementGraphItem == null || this.fixMeasureItems.Contains(this.SelectedMeasurementGraphItem.WaveGraphItem.Id))
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 適用ボタンの押下イベント
        /// </summary>
        private void ExecuteApplyCommand()
        {
            // DialogResult stays false unless Apply is used, so closing in any other way signals
            // no change.
            this.DialogResult = true;
            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// サンプリング回数再計算処理
        /// </summary>
        private void UpdateA7SamplingNum()
        {
            // Counts the channels in use: each analog item takes one channel, and all digital
            // items together take one more.
            int analogCt = 0;
            bool isDigital = false;

            foreach (var measureItem in this.MeasurementGraphItemInfos)
            {
                if (measureItem.WaveGraphItem.IsDigital)
                {
                    isDigital = true;
                }
                else
                {
                    analogCt++;
                }
            }

            if (isDigital)
            {
                analogCt++;
            }

            // For example, 2 analog and 3 digital items give 3 channels and 2048 samples. A count
            // of 0, or of more than 8, leaves SamplingNum unchanged, so an empty selection keeps
            // its earlier value, such as the initial 0.
            switch (analogCt)
            {
                case 1:
                    this.SamplingNum = 8192;
                    break;
                case 2:
                    this.SamplingNum = 4096;
                    break;
                case 3:
                case 4:
                    this.SamplingNum = 2048;
                    break;
                case 5:
                case 6:
                case 7:
                case 8:
                    this.SamplingNum = 1024;
                    break;
                default:
                    break;
            }
        }
    }
}
