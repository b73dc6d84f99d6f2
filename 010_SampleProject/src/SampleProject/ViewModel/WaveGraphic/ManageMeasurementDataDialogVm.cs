/*
 * Shows the captured waveform data of all devices and lets the user delete single entries or every
 * deletable one. GetMeasurementData rebuilds MeasurementDataList from WelvarexManager, and the
 * selected index drives SelectedMeasurementData and the enabled state of the delete buttons.
 * Before anything is removed from a device, CheckTriggerTimeGraph checks the trigger time graph
 * groups passed to the constructor. It refuses a deletion that would empty a group, and otherwise
 * prunes those groups. Data that is protected or marked latest is never deleted, and IsDeleted
 * records that at least one deletion went through.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;

using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// ManageMeasurementDataダイアログのViewModel
    /// </summary>
    public class ManageMeasurementDataDialogVm : DialogVmBase
    {
        /// <summary>
        /// 取り込み波形のリスト
        /// </summary>
        public ObservableCollection<WaveGraphicData> MeasurementDataList
        {
            get;
            set;
        } = new ObservableCollection<WaveGraphicData>();

        /// <summary>
        /// タイトル
        /// </summary>
        public string Title
        {
            get
            {
                return Resources.TitleManageMeasurementData;
            }
        }

        /// <summary>
        /// 選択中の取り込み波形
        /// </summary>
        public WaveGraphicData SelectedMeasurementData
        {
            get;
            set;
        }

        /// <summary>
        /// Groups of graph entries that each point at a WaveGraphicData. The constructor keeps the
        /// caller's list reference, so the pruning done in CheckTriggerTimeGraph is seen by whoever
        /// passed these lists in.
        /// </summary>
        private readonly List<List<GraphTargetMeasureData>> triggerTimeGraphs;

        private int selectedMeasurementDataIndex = 0;
        /// <summary>
        /// MeasurementDataListでの選択アイテムのインデックス
        /// </summary>
        public int SelectedMeasurementDataIndex
        {
            get
            {
                return this.selectedMeasurementDataIndex;
            }
            set
            {
                // Negative values such as -1 are ignored, so the index and SelectedMeasurementData
                // keep their last valid values. A value must be below MeasurementDataList.Count,
                // or the indexer on the next line throws.
                if (value >= 0)
                {
                    this.selectedMeasurementDataIndex = value;
                    // SelectedMeasurementData is an auto property that raises no change
                    // notification of its own; it is kept in step only through this setter.
                    this.SelectedMeasurementData = this.MeasurementDataList[value];

                    this.OnPropertyChanged(() => this.SelectedMeasurementDataIndex);
                    this.OnPropertyChanged(() => this.IsEnableDelete);
                    this.OnPropertyChanged(() => this.IsEnableAllDelete);
                }
            }
        }

        /// <summary>
        /// 削除が可能かくのフラグ
        /// </summary>
        public bool IsEnableDelete
        {
            get
            {
                // The count checks come before the indexer, so an empty list or a stale index
                // gives false instead of an exception. For example, with 3 items and index 3 the
                // result is false.
                return this.MeasurementDataList.Count > 0 && this.MeasurementDataList.Count > this.SelectedMeasurementDataIndex && this.CanDeleteData(this.MeasurementDataList[this.SelectedMeasurementDataIndex]);
            }
        }

        /// <summary>
        /// すべて削除が可能かくのフラグ
        /// </summary>
        public bool IsEnableAllDelete
        {
            get
            {
                // True as soon as any listed item is neither protected nor latest, which is the
                // same rule ExecuteDeleteAllCommand uses to pick what it removes.
                if (this.MeasurementDataList.Any(this.CanDeleteData))
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// 削除したかのフラグ
        /// </summary>
        public bool IsDeleted
        {
            // Set to true after any successful delete and never reset here, so it tells code that
            // reads the dialog afterwards whether device data changed.
            get;
            set;
        } = false;

        /// <summary>
        /// 削除コマンド
        /// </summary>
        public DelegateCommand DeleteCommand
        {
            get;
            set;
        }

        /// <summary>
        /// すべて削除コマンド
        /// </summary>
        public DelegateCommand DeleteAllCommand
        {
            get;
            set;
        }

        /// <summary>
        /// OKコマンド
        /// </summary>
        public DelegateCommand OkCommand
        {
            get;
            set;
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ManageMeasurementDataDialogVm(List<List<GraphTargetMeasureData>> triggerTimeGraphs)
        {
            this.DeleteCommand = new DelegateCommand(this.ExecuteDeleteCommand);
            this.DeleteAllCommand = new DelegateCommand(this.ExecuteDeleteAllCommand);
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);

            this.triggerTimeGraphs = triggerTimeGraphs;
        }

        /// <summary>
        /// 削除可能か
        /// </summary>
        /// <param name="data">対象の取り込み波形データ</param>
        /// <returns>削除可能ならtrue</returns>
        public bool CanDeleteData(WaveGraphicData data)
        {
            // Protected data and the latest data are both kept. Only data with neither flag set
            // counts as deletable.
            if (data.IsProtected)
            {
                return false;
            }

            if (data.IsLastest)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// ダイアログ表示イベント
        /// </summary>
        public override void Shown()
        {
            // The list is loaded only when the dialog is shown, not in the constructor, and the
            // first entry is selected if there is one.
            this.GetMeasurementData();
            if (this.MeasurementDataList.Count > 0)
            {
                this.SelectedMeasurementDataIndex = 0;
            }
        }

        /// <summary>
        /// ダイアログ終了前のイベント
        /// </summary>
        /// <param name="closeReason">MessageBoxを表示する時のメッセージ表記要因</param>
        /// <returns>
        /// True is cancel closing.
        /// False is close.
        /// </returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Always returns false, so closing is never cancelled.
            return false;
        }

        /// <summary>
        /// 削除ボタンの活性化を更新
        /// </summary>
        public void UpdateEnableDelete()
        {
            // Lets outside code refresh both button states after it changes the protection or
            // latest flags of listed data.
            this.OnPropertyChanged(() => this.IsEnableDelete);
            this.OnPropertyChanged(() => this.IsEnableAllDelete);
        }

        /// <summary>
        /// 削除ボタンの押下イベント
        /// </summary>
        /// <param name="obj">コマンドパラメータ</param>
        private void ExecuteDeleteCommand(object obj)
        {
            if (this.SelectedMeasurementData.IsProtected)
            {
                return;
            }

            // The selected entry is found in the device lists by matching the device display name,
            // then the data display name and measurement time. Only the first match is handled.
            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                if (amp.DisplayName == this.SelectedMeasurementData.AmpName)
                {
                    foreach (var data in amp.WaveGraphicDataList)
                    {
                        if (data.DisplayName == this.SelectedMeasurementData.DisplayName && data.MeasurementTime == this.SelectedMeasurementData.MeasurementTime)
                        {
                            var removeGraphDatas = new List<WaveGraphicData>() { data };
                            // Checking runs before removal; if it fails, the device list and the
                            // trigger time graph groups both stay untouched.
                            if (!this.CheckTriggerTimeGraph(removeGraphDatas))
                            {
                                return;
                            }

                            // The return a few lines below is required, because this removes from
                            // the list that the enclosing foreach is walking.
                            amp.WaveGraphicDataList.Remove(data);

                            // Rebuilding from the manager drops the removed entry from the view
                            // and resets the selection to the first item.
                            this.GetMeasurementData();
                            if (this.MeasurementDataList.Count > 0)
                            {
                                this.SelectedMeasurementDataIndex = 0;
                            }

                            this.IsDeleted = true;
                            return;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 全削除ボタンの押下イベント
        /// </summary>
        /// <param name="obj">コマンドパラメータ</param>
        private void ExecuteDeleteAllCommand(object obj)
        {
            // Collects every deletable item from every device first, so the trigger time graph
            // check can judge the whole set at once.
            var removeDatas = new List<WaveGraphicData>();
            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                removeDatas.AddRange(amp.WaveGraphicDataList.Where(v => !v.IsProtected && !v.IsLastest));
            }

            // If even one group would be emptied, nothing at all is deleted.
            if (!this.CheckTriggerTimeGraph(removeDatas))
            {
                return;
            }

            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                // Uses the same predicate as the collection step, so exactly the checked items are
                // removed.
                amp.WaveGraphicDataList.RemoveAll(v => !v.IsProtected && !v.IsLastest);
            }

            this.GetMeasurementData();
            if (this.MeasurementDataList.Count > 0)
            {
                this.SelectedMeasurementDataIndex = 0;
            }

            this.IsDeleted = true;
        }

        /// <summary>
        /// OKボタンの押下イベント
        /// </summary>
        /// <param name="obj">コマンドパラメータ</param>
        private void ExecuteOkCommand(object obj)
        {
            this.CloseDialogWindow(this);
        }

        /// <summary>
        /// 取り込み波形リストを更新
        /// </summary>
        private void GetMeasurementData()
        {
            // MeasurementDataList is cleared and refilled rather than replaced, so bindings keep
            // the same collection instance. The items come from a reversed copy of the manager's
            // data.
            this.MeasurementDataList.Clear();
            foreach (var waveData in WelvarexManager.Instance.WaveGraphicAmpDatas.Reverse().ToList())
            {
                this.MeasurementDataList.Add(waveData);
            }

            this.OnPropertyChanged(() => this.IsEnableDelete);
            this.OnPropertyChanged(() => this.IsEnableAllDelete);
        }

        /// <summary>
        /// タイムスタンプグラフチェック
        /// </summary>
        /// <param name="removeGraphDatas">チェック対象グラフ</param>
        /// <returns>true:成功,false:失敗</returns>
        private bool CheckTriggerTimeGraph(IEnumerable<WaveGraphicData> removeGraphDatas)
        {
            // 全部のグラフにない場合はエラー
            foreach (var triggerTimeGraph in this.triggerTimeGraphs)
            {
                // A group that is already empty is skipped, so it can never cause the error.
                if (triggerTimeGraph.Count == 0)
                {
                    continue;
                }

                // Counts the entries in this group that point at data about to be removed. For
                // example, a group of 3 entries with 2 of them targeted gives 2, which is not 3,
                // so it passes. If all 3 are targeted, the deletion is refused.
                var count = 0;
                foreach (var graph in triggerTimeGraph)
                {
                    if (removeGraphDatas.Any(x => x == graph.WaveGraphicData))
                    {
                        count++;
                    }
                }

                if (count == triggerTimeGraph.Count)
                {
                    // The error is shown over the active window, and false is returned before any
                    // pruning, so a refused deletion leaves every group as it was.
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrNotTimeStamp, Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive));
                    return false;
                }
            }

            // 取り込み波形を削除
            foreach (var data in removeGraphDatas)
            {
                // Pruning starts only after every group has passed. Each entry that points at
                // removed data is dropped from every group.
                for (int lp = 0; lp < this.triggerTimeGraphs.Count; lp++)
                {
                    this.triggerTimeGraphs[lp].RemoveAll(v => v.WaveGraphicData == data);
                }
            }

            return true;
        }
    }
}
