/*
 * Backs the block operation pattern dialog. Nearly every bound property reads and writes straight
 * through to the BlockCommandItem given to the constructor, so each edit lands in that item as
 * soon as the user makes it. Shown builds the input and output signal rows, but only for
 * analog-type servo amps, and then re-announces every setting and visibility property. Changing
 * the mode index recomputes which mode panel is visible. The fix command asks the item to reflect
 * its values, waits behind a splash and closes; the revert command and a confirmed close both call
 * the item's RevertParameter.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.View.BlockPatternSetting;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.BlockPatternSetting
{
    /// <summary>
    /// The view model holds no copy of the settings: apart from the visibility flags, the branch
    /// display type and the grid width, its state lives in the shared item. Because of that,
    /// anything that changes the item behind the bindings (reflect, revert) must be followed by
    /// OnPropertyChangedAllSettingProperty and UpdateVisibility so the view reads the new values.
    /// </summary>
    public class BlockPatternSettingDialogVm : DialogVmBase
    {
        /// <summary>
        /// スプラッシュ最低表示時間
        /// </summary>
        private const int MinSplashTime = 1500; // [ms]

        /// <summary>
        /// ブロック動作パターン情報アイテム
        /// </summary>
        private readonly BlockCommandItem item;

        /// <summary>
        /// 『基本パラメータ』の幅
        /// </summary>
        private System.Windows.GridLength gridColWidthLeft;

        /// <summary>
        /// 表示の種類
        /// </summary>
        public enum BlockBranchTypeEnum
        {
            /// <summary>
            /// アナログ量
            /// </summary>
            AnalogValue = 0,
            /// <summary>
            /// IN信号
            /// </summary>
            InputSignal = 1,
            /// <summary>
            /// OUT信号
            /// </summary>
            OutputSignal = 2,
        }

        /// <summary>
        /// ブロック動作分岐信号状態情報
        /// </summary>
        public class BlockBranchSignalState : ViewModelBase
        {
            /// <summary>
            /// Position of this row's entry in baseList; it is fixed for the life of the row, so
            /// the list must not be reordered or shortened while the row is bound.
            /// </summary>
            private readonly int index;
            /// <summary>
            /// The list is held by reference, so State reads and writes the caller's collection
            /// directly, here the item's input or output signal conditions.
            /// </summary>
            private readonly ObservableCollection<int> baseList;

            /// <summary>
            /// 信号名
            /// </summary>
            public string Name { get; private set; }
            /// <summary>
            /// 信号の状態
            /// </summary>
            public int State { get => baseList[index]; set { baseList[index] = value; OnPropertyChanged(() => State); } }

            /// <summary>
            /// 候補値
            /// </summary>
            /// <param name="baseList">基になるリスト</param>
            /// <param name="name">信号名</param>
            /// <param name="index">リストのインデックス</param>
            public BlockBranchSignalState(ObservableCollection<int> baseList, string name, int index)
            {
                // No bounds check is made here; an index outside baseList only fails later, when
                // State is read or written through the indexer.
                this.baseList = baseList;
                Name = name;
                this.index = index;
            }
        }

        /// <summary>
        /// IN信号状態一覧
        /// </summary>
        public ObservableCollection<BlockBranchSignalState> InputSignalStates { get; private set; } = new ObservableCollection<BlockBranchSignalState>();
        /// <summary>
        /// OUT信号状態一覧
        /// </summary>
        public ObservableCollection<BlockBranchSignalState> OutputSignalStates { get; private set; } = new ObservableCollection<BlockBranchSignalState>();

        /// <summary>
        /// ブロック条件の表示
        /// </summary>
        public Visibility BlockConditionVisibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：移動距離
        /// </summary>
        public Visibility Mode1Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：ティーチング(ワーク位置決め)
        /// </summary>
        public Visibility Mode2Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：ティーチング(搬送タイプ)
        /// </summary>
        public Visibility Mode3Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：絶対位置決め
        /// </summary>
        public Visibility Mode4Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：原点復帰
        /// </summary>
        public Visibility Mode5Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：速度設定
        /// </summary>
        public Visibility Mode6Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：信号出力
        /// </summary>
        public Visibility Mode7Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：休止
        /// </summary>
        public Visibility Mode8Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：ジャンプ
        /// </summary>
        public Visibility Mode9Visibility { get; private set; } = Visibility.Collapsed;
        /// <summary>
        /// モード別画面表示：条件分岐
        /// </summary>
        public Visibility Mode10Visibility { get; private set; } = Visibility.Collapsed;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="item">ブロック動作パターン情報アイテム</param>
        public BlockPatternSettingDialogVm(BlockCommandItem item)
        {
            // Title is an expression-bodied property returning a fixed string, so it can be used
            // before the item field is assigned.
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ開始");

            // Every pass-through property below dereferences this field, so a null item would fail
            // on the next line and on every binding read.
            this.item = item;

            // 関連のアイテムを初期化
            this.item.Init();

            // Both commands are created with no can-execute condition, so the buttons stay enabled
            // even when nothing has changed or errors exist.
            FixCommand = new DelegateCommand(FixCommandExecute);
            RevertCommand = new DelegateCommand(RevertCommandExecute);
        }

        /// <summary>
        /// タイトル
        /// </summary>
        public string Title => "ブロック動作パターン設定";

        /// <summary>
        /// 『基本パラメータ』の幅
        /// </summary>
        public System.Windows.GridLength GridColWidthLeft
        {
            // Nothing in this class assigns the width; it is only stored for the view and
            // announced when the view sets it.
            get => gridColWidthLeft;
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }

        /// <summary>
        /// 確定コマンド
        /// </summary>
        public DelegateCommand FixCommand { get; set; }

        /// <summary>
        /// 元に戻すコマンド
        /// </summary>
        public DelegateCommand RevertCommand { get; set; }

        /// <summary>
        /// 画面側の変更有無
        /// </summary>
        public bool IsModefied => item.IsModefied;

        /// <summary>
        /// エラー有無
        /// </summary>
        public bool ExistError => item.ExistError;

        /// <summary>
        /// エラー詳細
        /// </summary>
        public string ErrorDetail => item.ErrorDetail;

        /// <summary>
        /// 各モードの一覧
        /// </summary>
        public List<string> Modes => item.Modes;

        /// <summary>
        /// 各モードの選択インデックス
        /// </summary>
        public int ModeSelectedIndex
        {
            // Mode index 0 means no mode; UpdateVisibility maps 1 to 10 onto the matching
            // ModeNVisibility property.
            get => item.ModeSelectedIndex;
            set
            {
                // The value is written into the item first, so the UpdateVisibility call that
                // follows already sees the new mode when it reads ModeSelectedIndex.
                item.ModeSelectedIndex = value;
                // The visibility flags have private setters that raise no notification, so this
                // call is what makes the panels switch when the mode changes.
                UpdateVisibility();
                OnPropertyChanged(() => ModeSelectedIndex);
            }
        }
        /// <summary>
        /// 移動距離
        /// </summary>
        public int Movement
        {
            // Like the other value and index properties below, the getter reads from the item on
            // every access, so a notification is enough to show values the item changed itself.
            get => item.Movement;
            set
            {
                item.Movement = value;
                OnPropertyChanged(() => Movement);
            }
        }
        /// <summary>
        /// 目標位置
        /// </summary>
        public int TargetPosition
        {
            get => item.TargetPosition;
            set
            {
                item.TargetPosition = value;
                OnPropertyChanged(() => TargetPosition);
            }
        }
        /// <summary>
        /// 回転方向の一覧
        /// </summary>
        public List<string> RotateDirections => item.RotateDirections;
        /// <summary>
        /// 回転方向選択インデックス
        /// </summary>
        public int RotateDirectionSelectedIndex
        {
            get => item.RotateDirectionSelectedIndex;
            set
            {
                item.RotateDirectionSelectedIndex = value;
                OnPropertyChanged(() => RotateDirectionSelectedIndex);
            }
        }
        /// <summary>
        /// 原点復帰方法の一覧
        /// </summary>
        public List<string> HomingTypes => item.HomingTypes;
        /// <summary>
        /// 原点復帰方法選択インデックス
        /// </summary>
        public int HomingTypeSelectedIndex
        {
            get => item.HomingTypeSelectedIndex;
            set
            {
                item.HomingTypeSelectedIndex = value;
                OnPropertyChanged(() => HomingTypeSelectedIndex);
            }
        }
        /// <summary>
        /// 原点復帰開始方向の一覧
        /// </summary>
        public List<string> HomingDirections => item.HomingDirections;
        /// <summary>
        /// 原点復帰開始方向選択インデックス
        /// </summary>
        public int HomingDirectionSelectedIndex
        {
            get => item.HomingDirectionSelectedIndex;
            set
            {
                item.HomingDirectionSelectedIndex = value;
                OnPropertyChanged(() => HomingDirectionSelectedIndex);
            }
        }
        /// <summary>
        /// 停止方法の一覧
        /// </summary>
        public List<string> StoppingTypes => item.StoppingTypes;
        /// <summary>
        /// 停止方法選択インデックス
        /// </summary>
        public int StoppingTypeSelectedIndex
        {
            get => item.StoppingTypeSelectedIndex;
            set
            {
                item.StoppingTypeSelectedIndex = value;
                OnPropertyChanged(() => StoppingTypeSelectedIndex);
            }
        }
        /// <summary>
        /// 速度の一覧
        /// </summary>
        public List<int> SpeedSettings => item.SpeedSettings;
        /// <summary>
        /// 速度選択インデックス
        /// </summary>
        public int SpeedSelectedIndex
        {
            get => item.SpeedSelectedIndex;
            set
            {
                item.SpeedSelectedIndex = value;
                OnPropertyChanged(() => SpeedSelectedIndex);
            }
        }
        /// <summary>
        /// 加速度の一覧
        /// </summary>
        public List<int> AccelerationSettings => item.AccelerationSettings;
        /// <summary>
        /// 加速度選択インデックス
        /// </summary>
        public int AccelerationSelectedIndex
        {
            get => item.AccelerationSelectedIndex;
            set
            {
                item.AccelerationSelectedIndex = value;
                OnPropertyChanged(() => AccelerationSelectedIndex);
            }
        }
        /// <summary>
        /// 減速度の一覧
        /// </summary>
        public List<int> DecelerationSettings => item.DecelerationSettings;
        /// <summary>
        /// 減速度選択インデックス
        /// </summary>
        public int DecelerationSelectedIndex
        {
            get => item.DecelerationSelectedIndex;
            set
            {
                item.DecelerationSelectedIndex = value;
                OnPropertyChanged(() => DecelerationSelectedIndex);
            }
        }
        /// <summary>
        /// 待ち時間
        /// </summary>
        public int WaitTime
        {
            get => item.WaitTime;
            set
            {
                item.WaitTime = value;
                OnPropertyChanged(() => WaitTime);
            }
        }
        /// <summary>
        /// 出力対象の一覧
        /// </summary>
        public List<string> OutputSignalTypes => item.OutputSignalTypes;
        /// <summary>
        /// 出力対象0選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex0
        {
            // Slots 0 to 5 are fixed positions in the item's OutputSignalTypeSelectedIndexes, so
            // that collection needs at least six entries for these six properties to be read
            // without an index error.
            get => item.OutputSignalTypeSelectedIndexes[0];
            set
            {
                item.OutputSignalTypeSelectedIndexes[0] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex0);
            }
        }
        /// <summary>
        /// 出力対象1選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex1
        {
            get => item.OutputSignalTypeSelectedIndexes[1];
            set
            {
                item.OutputSignalTypeSelectedIndexes[1] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex1);
            }
        }
        /// <summary>
        /// 出力対象2選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex2
        {
            get => item.OutputSignalTypeSelectedIndexes[2];
            set
            {
                item.OutputSignalTypeSelectedIndexes[2] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex2);
            }
        }
        /// <summary>
        /// 出力対象3選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex3
        {
            get => item.OutputSignalTypeSelectedIndexes[3];
            set
            {
                item.OutputSignalTypeSelectedIndexes[3] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex3);
            }
        }
        /// <summary>
        /// 出力対象4選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex4
        {
            get => item.OutputSignalTypeSelectedIndexes[4];
            set
            {
                item.OutputSignalTypeSelectedIndexes[4] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex4);
            }
        }
        /// <summary>
        /// 出力対象5選択インデックス
        /// </summary>
        public int OutputSignalTypeSelectedIndex5
        {
            get => item.OutputSignalTypeSelectedIndexes[5];
            set
            {
                item.OutputSignalTypeSelectedIndexes[5] = value;
                OnPropertyChanged(() => OutputSignalTypeSelectedIndex5);
            }
        }
        /// <summary>
        /// 目標ブロック番号の一覧
        /// </summary>
        public List<int> JumpTargetBlocks => item.JumpTargetBlocks;
        /// <summary>
        /// 目標ブロック番号選択インデックス
        /// </summary>
        public int JumpTargetBlockSelectedIndex
        {
            get => item.JumpTargetBlockSelectedIndex;
            set
            {
                item.JumpTargetBlockSelectedIndex = value;
                OnPropertyChanged(() => JumpTargetBlockSelectedIndex);
            }
        }
        /// <summary>
        /// 分岐条件の一覧
        /// </summary>
        public List<string> BranchConditions => item.BranchConditions;
        /// <summary>
        /// 分岐条件選択インデックス
        /// </summary>
        public int BranchConditionSelectedIndex
        {
            get => item.BranchConditionSelectedIndex;
            set
            {
                item.BranchConditionSelectedIndex = value;
                OnPropertyChanged(() => BranchConditionSelectedIndex);
            }
        }
        /// <summary>
        /// ブロック条件の一覧
        /// </summary>
        public List<string> BlockConditions => item.BlockConditions;
        /// <summary>
        /// ブロック条件選択インデックス
        /// </summary>
        public int BlockConditionSelectedIndex
        {
            get => item.BlockConditionSelectedIndex;
            set
            {
                item.BlockConditionSelectedIndex = value;
                OnPropertyChanged(() => BlockConditionSelectedIndex);
            }
        }
        /// <summary>
        /// 分岐条件対象アナログ量の一覧
        /// </summary>
        public List<string> BranchConditionTargets => item.BranchConditionTargets;
        /// <summary>
        /// 分岐条件対象アナログ量選択インデックス
        /// </summary>
        public int BranchConditionTargetSelectedIndex
        {
            get => item.BranchConditionTargetSelectedIndex;
            set
            {
                item.BranchConditionTargetSelectedIndex = value;
                OnPropertyChanged(() => BranchConditionTargetSelectedIndex);
                // The target index alone decides which editor the view shows: 7 selects the IN
                // signal list, 8 the OUT signal list and any other value, including 0 or -1, the
                // analog value input. For example, setting the index to 8 stores 8 in the item and
                // sets BlockBranchType to OutputSignal.
                BlockBranchType = value switch
                {
                    7 => BlockBranchTypeEnum.InputSignal,
                    8 => BlockBranchTypeEnum.OutputSignal,
                    _ => BlockBranchTypeEnum.AnalogValue,
                };
            }
        }
        /// <summary>
        /// Defaults to AnalogValue, the enum's zero value, until the target index setter runs;
        /// OnPropertyChangedAllSettingProperty runs that setter, so the type is brought in line
        /// with the item on Shown, fix and revert.
        /// </summary>
        private BlockBranchTypeEnum blockBranchType;
        /// <summary>
        /// 表示の種類
        /// </summary>
        public BlockBranchTypeEnum BlockBranchType
        {
            get => blockBranchType;
            set
            {
                blockBranchType = value;
                OnPropertyChanged(() => BlockBranchType);
            }
        }
        /// <summary>
        /// 分岐条件の値
        /// </summary>
        public int BranchConditionTargetValue
        {
            // One integer is shared by every branch target; only which editor the view shows
            // changes, through BlockBranchType.
            get => item.BranchConditionTargetValue;
            set
            {
                item.BranchConditionTargetValue = value;
                OnPropertyChanged(() => BranchConditionTargetValue);
            }
        }
        /// <summary>
        /// 信号条件の候補値
        /// </summary>
        public List<string> BranchSignalConditions => item.BranchSignalConditions;

        /// <summary>
        /// 表示時処理
        /// </summary>
        public override void Shown()
        {
            // The product number of the motor's parent amp decides whether signal rows are built
            // and which pins are listed.
            var productNo = PanatermManager.Instance.GetParentProductNo(item.Motor);
            // Only analog-type servo amps get signal rows. For any other amp this raises the
            // initial notifications and visibility update and returns early, so both signal lists
            // stay empty.
            if (!SeriesInfo.Instance.IsAnalogTypeServoAmp(productNo))
            {
                OnPropertyChangedAllSettingProperty();
                UpdateVisibility();
                return;
            }

            // Only pins flagged as inputs become IN rows, and their order in the returned list
            // sets the row indexes, so it must match the order of the item's input signal
            // conditions.
            var inputPins = PanatermManager.Instance.GetPinsFromDbByProductNo(productNo)
                .FindAll(x => x.IsInput);

            for (int i = 0; i < inputPins.Count; i++)
            {
                // The row label joins the parameter name and the first pin number; a pin with
                // ParamName "X" and FirstPinNo 5 is shown as "X(Pin5)".
                var name = $"{inputPins[i].ParamName}(Pin{inputPins[i].FirstPinNo})";
                // Row i reads and writes item.InputSignalConditions[i], so that list needs at
                // least as many entries as there are input pins, or the binding fails on the first
                // read.
                InputSignalStates.Add(new(item.InputSignalConditions, name, i));
            }
            // OUT rows come from the item's own name list rather than the pin table, and row i is
            // tied to item.OutputSignalConditions[i], so both lists need matching lengths.
            for (int i = 0; i < item.OutputSignalNames.Count; i++)
            {
                OutputSignalStates.Add(new(item.OutputSignalConditions, item.OutputSignalNames[i], i));
            }
            // Notifications are raised after the signal rows are built, so bindings read the final
            // state once; they also set the branch type from the target index.
            OnPropertyChangedAllSettingProperty();
            UpdateVisibility();
        }

        /// <summary>
        /// 閉じる際処理
        /// </summary>
        /// <param name="closeReason"></param>
        /// <returns>閉じるキャンセル有無</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Starting at Yes means an unmodified dialog closes without any prompt.
            var confirmResult = MessageBoxResult.Yes;

            // The question is asked only when the item reports changes; otherwise confirmResult
            // stays Yes and nothing is reverted.
            if (IsModefied)
            {
                // Dispatcher.Invoke runs the prompt on the UI thread and waits for it to finish,
                // so confirmResult holds the answer before the check below, even when Closing is
                // called from another thread.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    confirmResult = ShowMessageDialog(Resources.MsgDiscardChanges, MessageDialog.MessageTypes.YesNo);

                    if (confirmResult == MessageBoxResult.Yes)
                    {
                        // 閉じるときに（画面側に変更があったときに）元に戻す
                        item.RevertParameter();
                    }
                });
            }

            // The return value means "cancel the close": false lets the window close, true keeps
            // it open. Answering No leaves the item's edits in place and the dialog open.
            if (confirmResult == MessageBoxResult.Yes)
            {
                P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ終了");
                // 閉じる
                return false;
            }
            else
            {
                // 閉じるのをキャンセル
                return true;
            }
        }

        /// <summary>
        /// Mode(Parameter順序重視の為NZ16から順序変更して記述)切り替え時のBlockConditionのVisibilityを更新する処理
        /// </summary>
        private void UpdateVisibility()
        {
            // Every mode panel is reset first, so at most one ModeNVisibility is Visible after the
            // switch.
            AllCollapsed();
            // The block condition area is shown for every mode except 0; an index outside 0 to 10
            // matches no case and leaves all mode panels collapsed with the block condition still
            // visible.
            BlockConditionVisibility = Visibility.Visible;
            // For example, index 5 collapses everything, keeps the block condition visible and
            // sets only Mode5Visibility, while index 0 leaves every panel and the block condition
            // collapsed.
            switch (ModeSelectedIndex)
            {
                case 0:  //なし
                    BlockConditionVisibility = Visibility.Collapsed;
                    break;
                case 1:  //移動距離
                    Mode1Visibility = Visibility.Visible;
                    break;
                case 2:  //絶対位置決め
                    Mode2Visibility = Visibility.Visible;
                    break;
                case 3:  //ティーチング(ワーク位置決め)
                    Mode3Visibility = Visibility.Visible;
                    break;
                case 4:  //ティーチング(搬送タイプ)
                    Mode4Visibility = Visibility.Visible;
                    break;
                case 5:　//原点復帰
                    Mode5Visibility = Visibility.Visible;
                    break;
                case 6:  //速度設定
                    Mode6Visibility = Visibility.Visible;
                    break;
                case 7:  //信号出力
                    Mode7Visibility = Visibility.Visible;
                    break;
                case 8:  //休止
                    Mode8Visibility = Visibility.Visible;
                    break;
                case 9:  //ジャンプ
                    Mode9Visibility = Visibility.Visible;
                    break;
                case 10: //条件分岐
                    Mode10Visibility = Visibility.Visible;
                    break;
            }
            // The switch only assigned fields through private setters that raise nothing, so this
            // notification pass is what updates the view.
            OnPropertyChangedAllVisibility();
        }

        /// <summary>
        /// 各モードの画面を非表示にする処理
        /// </summary>
        private void AllCollapsed()
        {
            // BlockConditionVisibility is not touched here; UpdateVisibility sets it on its own
            // straight after calling this method.
            Mode1Visibility = Visibility.Collapsed;
            Mode2Visibility = Visibility.Collapsed;
            Mode3Visibility = Visibility.Collapsed;
            Mode4Visibility = Visibility.Collapsed;
            Mode5Visibility = Visibility.Collapsed;
            Mode6Visibility = Visibility.Collapsed;
            Mode7Visibility = Visibility.Collapsed;
            Mode8Visibility = Visibility.Collapsed;
            Mode9Visibility = Visibility.Collapsed;
            Mode10Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// バインド対象のプロパティ変更通知（パラメータファイルから再読しＵＩに反映した場合も含む）
        /// </summary>
        private void OnPropertyChangedAllSettingProperty()
        {
            // Each call makes the view re-read the value from the item; no values are written here
            // except the branch target index, which is assigned to itself below.
            OnPropertyChanged(() => ModeSelectedIndex);

            OnPropertyChanged(() => Movement);
            OnPropertyChanged(() => SpeedSelectedIndex);

            OnPropertyChanged(() => TargetPosition);

            OnPropertyChanged(() => RotateDirectionSelectedIndex);

            OnPropertyChanged(() => WaitTime);

            OnPropertyChanged(() => HomingTypeSelectedIndex);
            OnPropertyChanged(() => HomingDirectionSelectedIndex);

            OnPropertyChanged(() => StoppingTypeSelectedIndex);

            OnPropertyChanged(() => AccelerationSelectedIndex);
            OnPropertyChanged(() => DecelerationSelectedIndex);

            // All six output slots are re-announced, so all six entries of the item's collection
            // are read here.
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex0);
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex1);
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex2);
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex3);
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex4);
            OnPropertyChanged(() => OutputSignalTypeSelectedIndex5);

            OnPropertyChanged(() => JumpTargetBlockSelectedIndex);

            OnPropertyChanged(() => BlockConditionSelectedIndex);
            OnPropertyChanged(() => BranchConditionSelectedIndex);
            // The setter raises the notification and sets the branch display type from the index.
            BranchConditionTargetSelectedIndex = BranchConditionTargetSelectedIndex;
            OnPropertyChanged(() => BranchConditionTargetValue);
            // Only notifications are raised here; the flags are not recomputed, which is why
            // callers follow this method with UpdateVisibility.
            OnPropertyChangedAllVisibility();
        }

        /// <summary>
        /// バインド対象のVisibilityプロパティの変更通知
        /// </summary>
        private void OnPropertyChangedAllVisibility()　　
        {
            // BlockConditionVisibility is raised together with the mode flags because
            // UpdateVisibility changes it on each mode switch.
            OnPropertyChanged(() => BlockConditionVisibility);
            OnPropertyChanged(() => Mode1Visibility);
            OnPropertyChanged(() => Mode2Visibility);
            OnPropertyChanged(() => Mode3Visibility);
            OnPropertyChanged(() => Mode4Visibility);
            OnPropertyChanged(() => Mode5Visibility);
            OnPropertyChanged(() => Mode6Visibility);
            OnPropertyChanged(() => Mode7Visibility);
            OnPropertyChanged(() => Mode8Visibility);
            OnPropertyChanged(() => Mode9Visibility);
            OnPropertyChanged(() => Mode10Visibility);
        }

        /// <summary>
        /// 確定ボタンクリック時の動作
        /// </summary>
        private async void FixCommandExecute()
        {
            // Runs as an async void command handler, so an exception after the await is not
            // returned to the button that started it.
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:変更確定開始");

            // UI 上からパラメータ情報へ反映
            if (!item.ReflectParameter())
            {
                // On failure the dialog stays open and only the error state is refreshed, so the
                // user can correct the values; ExistError and ErrorDetail read straight from the
                // item and raise nothing by themselves.
                OnPropertyChanged(() => ExistError);
                OnPropertyChanged(() => ErrorDetail);
                P7Log.Print(P7LogTypes.Abnormal, "[BlockCommandItem] item.ReflectParameter");
                return;
            }

            // 重いので、処理している風味の演出のスプラッシュ画面を表示
            ShowSplash("パラメータに反映しています", null);
            // The wait runs on a pool thread, so the UI thread keeps drawing the splash while this
            // handler is suspended at the await.
            await Task.Run(() =>
            {
                // 最低表示時間を起動
                var startTime = System.DateTime.Now;

                // startTime is taken just before this line and nothing runs in between, so elapsed
                // is close to 0 ms and the sleep below lasts nearly the full 1500 ms.
                var elapsedTime = System.DateTime.Now - startTime;
                if (elapsedTime.TotalMilliseconds < MinSplashTime)
                {
                    // With 3 ms elapsed, for example, the thread sleeps 1500 − 3 = 1497 ms; the
                    // cast drops the fractional milliseconds.
                    Thread.Sleep(MinSplashTime - (int)elapsedTime.TotalMilliseconds);
                }
            });
            // スプラッシュ画面を閉じる
            CloseSplash();

            // 画面側の項目を更新する
            OnPropertyChangedAllSettingProperty();
            // Reflecting may change values in the item, so the settings, panels and error state
            // are all re-announced before the window closes.
            UpdateVisibility();
            OnPropertyChanged(() => ExistError);
            OnPropertyChanged(() => ErrorDetail);

            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:変更確定終了");

            // Closing goes through the same path as the close button.
            CloseCommandExecute();
        }

        /// <summary>
        /// 元に戻すボタンクリック時の動作
        /// </summary>
        private void RevertCommandExecute()
        {
            // Revert keeps the dialog open; only the item's values and the view are reset.
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:変更取り消し開始");

            // The item restores its own values; this view model keeps no snapshot, so everything
            // after this only re-announces the item's values.
            item.RevertParameter();

            // 画面側の項目を更新する
            OnPropertyChangedAllSettingProperty();
            // The mode index may have changed with the revert, so the panels are recomputed after
            // the values are re-announced.
            UpdateVisibility();

            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:変更取り消し終了");
        }

        /// <summary>
        /// 閉じるボタンクリック時の動作
        /// </summary>
        private void CloseCommandExecute()
        {
            // The start and end log lines bracket the window close, so they show whether the close
            // call returned.
            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:閉じる開始");

            // 画面が閉じられる際の動作(Closing())に合わせた処理
            CloseDialogWindow(this);

            P7Log.Print(P7LogTypes.Normal, Title + "ダイアログ:閉じる終了");
        }
    }
}
