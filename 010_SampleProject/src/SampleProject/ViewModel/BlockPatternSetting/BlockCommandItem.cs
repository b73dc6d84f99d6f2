/*
 * Holds the editable settings of one block for the block pattern dialog as two snapshots of a
 * private Values class. One is current, which the bound properties read and write; the other is
 * committed. Init sizes the input and output signal lists from the pins of the motor's parent amp
 * and commits. ReflectParameter range-checks a few selections and commits only when all of them
 * pass; RevertParameter copies committed back. Signal conditions live in observable collections
 * for binding and are copied into the snapshots' arrays only on commit, which is why IsModefied
 * compares them separately.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;

namespace SampleProject.ViewModel.BlockPatternSetting
{
    /// <summary>
    /// ブロック動作パターン情報アイテム（BlockPatternSettingDialogVm が編集する1ブロック分の設定）。
    /// 画面で変えた値は ReflectParameter で確定し、RevertParameter で確定済みの値に戻す。
    /// </summary>
    public class BlockCommandItem
    {
        /// <summary>出力信号の設定数（ダイアログの OutputSignalTypeSelectedIndex0～5）</summary>
        public const int OutputSignalCount = 6;

        /// <summary>ジャンプ先にできるブロック数</summary>
        public const int BlockCount = 256;

        /// <summary>確定済みの値</summary>
        private Values committed = new Values();

        /// <summary>画面で編集中の値</summary>
        private Values current = new Values();

        /// <summary>
        /// 対象のモータを指定して作る
        /// </summary>
        public BlockCommandItem(Motor motor)
        {
            this.Motor = motor;
        }

        /// <summary>対象のモータ</summary>
        public Motor Motor { get; }

        /// <summary>画面側の変更有無</summary>
        public bool IsModefied => !this.current.SameAs(this.committed)
            || !this.InputSignalConditions.SequenceEqual(this.committed.InputSignals)
            || !this.OutputSignalConditions.SequenceEqual(this.committed.OutputSignals);

        /// <summary>エラー有無</summary>
        public bool ExistError => !string.IsNullOrEmpty(this.ErrorDetail);

        /// <summary>エラー詳細</summary>
        public string ErrorDetail { get; private set; } = string.Empty;

        /// <summary>各モードの一覧（並びはダイアログの UpdateVisibility の番号）</summary>
        public List<string> Modes { get; } = new List<string>
        {
            "なし", "移動距離", "絶対位置決め", "ティーチング(ワーク位置決め)", "ティーチング(搬送タイプ)",
            "原点復帰", "速度設定", "信号出力", "休止", "ジャンプ", "条件分岐",
        };

        public List<string> RotateDirections { get; } = new List<string> { "正方向", "負方向" };
        public List<string> HomingTypes { get; } = new List<string> { "原点センサ", "リミットセンサ", "押当て", "Z相" };
        public List<string> HomingDirections { get; } = new List<string> { "正方向", "負方向" };
        public List<string> StoppingTypes { get; } = new List<string> { "減速停止", "即停止" };
        /// <summary>
        /// Sixteen choices, 0 to 15, so Check accepts speed, acceleration and deceleration indexes
        /// 0 through 15 only.
        /// </summary>
        public List<int> SpeedSettings { get; } = Enumerable.Range(0, 16).ToList();
        public List<int> AccelerationSettings { get; } = Enumerable.Range(0, 16).ToList();
        public List<int> DecelerationSettings { get; } = Enumerable.Range(0, 16).ToList();
        public List<string> OutputSignalTypes { get; } = new List<string> { "変化なし", "OFF", "ON" };
        /// <summary>
        /// Block numbers 0 to 255, one per index, so the jump target index equals the block number.
        /// </summary>
        public List<int> JumpTargetBlocks { get; } = Enumerable.Range(0, BlockCount).ToList();
        public List<string> BranchConditions { get; } = new List<string> { "=", "≠", ">", "<", "≧", "≦" };
        public List<string> BlockConditions { get; } = new List<string> { "動作完了", "指令完了", "位置決め完了" };

        /// <summary>分岐条件の対象（7 は IN信号、8 は OUT信号：ダイアログが表示を切り替える番号）</summary>
        public List<string> BranchConditionTargets { get; } = new List<string>
        {
            "指令位置", "実位置", "位置偏差", "指令速度", "実速度", "トルク指令", "アナログ入力", "IN信号", "OUT信号",
        };

        /// <summary>信号条件の候補値（BlockBranchSignalState.State の値）</summary>
        public List<string> BranchSignalConditions { get; } = new List<string> { "無視", "OFF", "ON" };

        /// <summary>IN信号ごとの条件（親アンプの入力ピンの順）</summary>
        public ObservableCollection<int> InputSignalConditions { get; } = new ObservableCollection<int>();

        /// <summary>OUT信号ごとの条件（OutputSignalNames と同じ順）</summary>
        public ObservableCollection<int> OutputSignalConditions { get; } = new ObservableCollection<int>();

        /// <summary>OUT信号の名前（親アンプの出力ピン）</summary>
        public List<string> OutputSignalNames { get; } = new List<string>();

        /// <summary>
        /// These pass straight through to current and raise no change notifications; edits stay
        /// uncommitted until ReflectParameter and are dropped by RevertParameter.
        /// </summary>
        public int ModeSelectedIndex { get => this.current.Mode; set => this.current.Mode = value; }
        public int Movement { get => this.current.Movement; set => this.current.Movement = value; }
        public int TargetPosition { get => this.current.TargetPosition; set => this.current.TargetPosition = value; }
        public int RotateDirectionSelectedIndex { get => this.current.RotateDirection; set => this.current.RotateDirection = value; }
        public int HomingTypeSelectedIndex { get => this.current.HomingType; set => this.current.HomingType = value; }
        public int HomingDirectionSelectedIndex { get => this.current.HomingDirection; set => this.current.HomingDirection = value; }
        public int StoppingTypeSelectedIndex { get => this.current.StoppingType; set => this.current.StoppingType = value; }
        public int SpeedSelectedIndex { get => this.current.Speed; set => this.current.Speed = value; }
        public int AccelerationSelectedIndex { get => this.current.Acceleration; set => this.current.Acceleration = value; }
        public int DecelerationSelectedIndex { get => this.current.Deceleration; set => this.current.Deceleration = value; }
        public int WaitTime { get => this.current.WaitTime; set => this.current.WaitTime = value; }
        /// <summary>
        /// Returns current's own array, so element writes edit the pending values in place; after
        /// RevertParameter a different array is returned because current is replaced.
        /// </summary>
        public int[] OutputSignalTypeSelectedIndexes => this.current.OutputSignalTypes;
        public int JumpTargetBlockSelectedIndex { get => this.current.JumpTargetBlock; set => this.current.JumpTargetBlock = value; }
        public int BranchConditionSelectedIndex { get => this.current.BranchCondition; set => this.current.BranchCondition = value; }
        public int BlockConditionSelectedIndex { get => this.current.BlockCondition; set => this.current.BlockCondition = value; }
        public int BranchConditionTargetSelectedIndex { get => this.current.BranchConditionTarget; set => this.current.BranchConditionTarget = value; }
        public int BranchConditionTargetValue { get => this.current.BranchConditionTargetValue; set => this.current.BranchConditionTargetValue = value; }

        /// <summary>
        /// 関連のアイテムを初期化（親アンプのピンから信号の並びを作り、今の値を確定済みにする）
        /// </summary>
        public void Init()
        {
            // Pins come from the database entry for the parent amp's product number, not for the
            // motor itself.
            var pins = PanatermManager.Instance.GetPinsFromDbByProductNo(PanatermManager.Instance.GetParentProductNo(this.Motor));
            // The collections are cleared rather than replaced, so bound views keep referring to
            // the same instances.
            this.OutputSignalNames.Clear();
            this.InputSignalConditions.Clear();
            this.OutputSignalConditions.Clear();
            // A null pin list leaves all three lists empty. Example: two input pins and one output
            // pin give InputSignalConditions [0, 0] and OutputSignalConditions [0]. They also give
            // one name made of the pin's ParamName followed by Pin and its FirstPinNo in
            // parentheses.
            foreach (var pin in pins ?? Enumerable.Empty<Model.IOSetting.PinParamInfo>())
            {
                if (pin.IsInput)
                {
                    this.InputSignalConditions.Add(0);
                }
                else
                {
                    this.OutputSignalNames.Add($"{pin.ParamName}(Pin{pin.FirstPinNo})");
                    this.OutputSignalConditions.Add(0);
                }
            }

            // Copying the fresh zeros into current before committing makes IsModefied false right
            // after Init.
            this.current.InputSignals = this.InputSignalConditions.ToArray();
            this.current.OutputSignals = this.OutputSignalConditions.ToArray();
            this.committed = this.current.Clone();
            // Cleared so no earlier failure shows after reinitialising.
            this.ErrorDetail = string.Empty;
        }

        /// <summary>
        /// 画面の値を確かめて確定する（選択が候補の外、待ち時間が負ならエラーにして確定しない）
        /// </summary>
        public bool ReflectParameter()
        {
            var errors = new List<string>();
            // Only mode, speed, acceleration, deceleration, jump target and wait time are checked;
            // other fields are committed as entered.
            Check(errors, "モード", this.ModeSelectedIndex, this.Modes.Count);
            Check(errors, "速度", this.SpeedSelectedIndex, this.SpeedSettings.Count);
            Check(errors, "加速度", this.AccelerationSelectedIndex, this.AccelerationSettings.Count);
            Check(errors, "減速度", this.DecelerationSelectedIndex, this.DecelerationSettings.Count);
            Check(errors, "ジャンプ先ブロック", this.JumpTargetBlockSelectedIndex, this.JumpTargetBlocks.Count);
            if (this.WaitTime < 0)
            {
                errors.Add("待ち時間");
            }

            // Example: speed index 16 and wait time -1 give an ErrorDetail with both field names
            // joined by a comma and return false, leaving committed unchanged; a later success
            // clears ErrorDetail.
            this.ErrorDetail = string.Join(", ", errors);
            if (errors.Count > 0)
            {
                return false;
            }

            // The live collections are copied into current first, then the whole snapshot is
            // cloned so later edits to current cannot reach committed.
            this.current.InputSignals = this.InputSignalConditions.ToArray();
            this.current.OutputSignals = this.OutputSignalConditions.ToArray();
            this.committed = this.current.Clone();
            return true;
        }

        /// <summary>
        /// 確定済みの値に戻す
        /// </summary>
        public void RevertParameter()
        {
            // A clone, not the committed object itself, so further edits do not alter the
            // committed values.
            this.current = this.committed.Clone();
            // Values are written into the existing collections element by element instead of
            // replacing them, which keeps bound views attached; the loop stops at the shorter
            // length if the counts ever differ.
            for (int i = 0; i < this.InputSignalConditions.Count && i < this.committed.InputSignals.Length; i++)
            {
                this.InputSignalConditions[i] = this.committed.InputSignals[i];
            }

            for (int i = 0; i < this.OutputSignalConditions.Count && i < this.committed.OutputSignals.Length; i++)
            {
                this.OutputSignalConditions[i] = this.committed.OutputSignals[i];
            }

            this.ErrorDetail = string.Empty;
        }

        /// <summary>
        /// An index is valid when 0 &lt;= index &lt; count; with 11 modes, for example, 10 passes
        /// and 11 fails.
        /// </summary>
        private static void Check(List<string> errors, string name, int index, int count)
        {
            if (index < 0 || index >= count)
            {
                errors.Add(name);
            }
        }

        /// <summary>
        /// 1ブロック分の値
        /// </summary>
        private class Values
        {
            public int Mode;
            public int Movement;
            public int TargetPosition;
            public int RotateDirection;
            public int HomingType;
            public int HomingDirection;
            public int StoppingType;
            public int Speed;
            public int Acceleration;
            public int Deceleration;
            public int WaitTime;
            public int JumpTargetBlock;
            public int BranchCondition;
            public int BlockCondition;
            public int BranchConditionTarget;
            public int BranchConditionTargetValue;
            /// <summary>
            /// Fixed at OutputSignalCount entries; the two signal arrays below start empty until
            /// Init fills them.
            /// </summary>
            public int[] OutputSignalTypes = new int[OutputSignalCount];
            public int[] InputSignals = new int[0];
            public int[] OutputSignals = new int[0];

            /// <summary>
            /// MemberwiseClone copies the ints but shares the arrays, so each array is cloned too;
            /// without that, writing through OutputSignalTypeSelectedIndexes would change both
            /// snapshots.
            /// </summary>
            public Values Clone()
            {
                var copy = (Values)this.MemberwiseClone();
                copy.OutputSignalTypes = (int[])this.OutputSignalTypes.Clone();
                copy.InputSignals = (int[])this.InputSignals.Clone();
                copy.OutputSignals = (int[])this.OutputSignals.Clone();
                return copy;
            }

            /// <summary>
            /// Compares every scalar, and OutputSignalTypes element by element; InputSignals and
            /// OutputSignals are left out here and are compared by IsModefied against the
            /// collections.
            /// </summary>
            public bool SameAs(Values b)
            {
                return this.Mode == b.Mode && this.Movement == b.Movement && this.TargetPosition == b.TargetPosition
                    && this.RotateDirection == b.RotateDirection && this.HomingType == b.HomingType && this.HomingDirection == b.HomingDirection
                    && this.StoppingType == b.StoppingType && this.Speed == b.Speed && this.Acceleration == b.Acceleration
                    && this.Deceleration == b.Deceleration && this.WaitTime == b.WaitTime && this.JumpTargetBlock == b.JumpTargetBlock
                    && this.BranchCondition == b.BranchCondition && this.BlockCondition == b.BlockCondition
                    && this.BranchConditionTarget == b.BranchConditionTarget && this.BranchConditionTargetValue == b.BranchConditionTargetValue
                    && this.OutputSignalTypes.SequenceEqual(b.OutputSignalTypes);
            }
        }
    }
}
