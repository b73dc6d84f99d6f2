/*
 * Drives a page that turns laser interferometer measurements from a CSV file into an axis's
 * correction curve in the amplifier. LaserInterferometerItems is the shared grid source. Loading a
 * CSV fills each row's Position and CorrectionQuantity, and reading the amplifier fills the Read*
 * and Calc* columns through ReadParameter and SetGantryParameters. The projection conversion then
 * fills the Calc*Convert* columns with one of three formulas picked by motorType and controlMode.
 * Conversion is refused until both a load and a read have happened, and writing goes to RAM, then
 * EEPROM, then reads the amplifier back.
 */
using SolveRex;
using Gantry.Common;
using Gantry.Model;
using Microsoft.Win32;
using Minas6Tools.Drivers;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Windows;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// Grid rows outlive single operations. A CSV load and an amplifier read each merge into the
    /// existing rows by index instead of replacing them, so one side's columns survive when the
    /// other side is reloaded. Rows that end up with neither kind of data are removed.
    /// </summary>
    public class LaserInterferometerPageVm : PageVMBase
    {
        // 親のViewModel
        private readonly GantryWindowVm gantryWindowVm;

        #region "プロパティ-データグリッド"

        /// <summary>
        /// 選択行
        /// </summary>
        private LaserInterferometerItem selectedLaserInterferometerItem;

        /// <summary>
        /// 読み込んだCSVファイル名
        /// </summary>
        public string CsvFileName { get; set; } = string.Empty;

        /// <summary>
        /// 補正カーブのデータ
        /// </summary>
        public ObservableCollection<LaserInterferometerItem> LaserInterferometerItems { get; set; } = new ObservableCollection<LaserInterferometerItem>();

        /// <summary>
        /// true:計測ツールと搭載方向一致
        /// </summary>
        public bool IsMatchDirection { get; set; } = true;

        #endregion

        #region フィールド & プロパティ

        /// <summary>
        /// ドライバー
        /// </summary>
        private IComm comm;

        /// <summary>
        /// 軸番号（0：第１軸 1：第２軸）
        /// </summary>
        private int axisNo;

        /// <summary>
        /// 座標系(0:回転型, 1:直線型)
        /// </summary>
        private int motorType = -1;

        /// <summary>
        /// 制御モード（0:セミクローズド, 6:フルクローズド）
        /// </summary>
        private int controlMode = -1;

        /// <summary>
        /// 読み込み状態(true:読み込み済み false:未読込)
        /// </summary>
        private bool isRead;

        /// <summary>
        /// 読込み状態(true:読み込み済み false:未読込)
        /// </summary>
        private bool isLoaded;

        /// <summary>
        /// 一般アンプval極性
        /// </summary>
        private PolarityTypes? polarityAxis;

        /// <summary>
        /// 一般アンプval原点座標
        /// </summary>
        private int? homeOffsetAxis;

        /// <summary>
        /// スケール基点位置最小値
        /// </summary>
        public long ScaleBasePositionMinimum => long.MinValue;

        /// <summary>
        /// スケール基点位置最大値
        /// </summary>
        public long ScaleBasePositionMaximum => long.MaxValue;

        /// <summary>
        /// ギア比
        /// </summary>
        private double gearRatio = 1;

        /// <summary>
        /// ガントリパラメータ用 ボールねじピッチパラメータ
        /// </summary>
        public double BallScrewPitch { get; set; } = 10.0;
        /// <summary>
        /// ガントリパラメータ用 ボールねじピッチパラメータ最小値
        /// </summary>
        public double BallScrewPitchMinimum => 0.1;
        /// <summary>
        /// ガントリパラメータ用 ボールねじピッチパラメータ最大値
        /// </summary>
        public double BallScrewPitchMaximum => 1000;

        /// <summary>
        /// ガントリパラメータ用 エンコーダ分解能
        /// </summary>
        private int encResolution = 1;

        /// <summary>
        /// ガントリパラメータ用 外部スケールパルス数
        /// </summary>
        public int ExternalScaleResolution { get; set; } = 100;
        /// <summary>
        /// ガントリパラメータ用 外部スケールパルス数最小値
        /// </summary>
        public int ExternalScaleResolutionMinimum => 1;
        /// <summary>
        /// ガントリパラメータ用 外部スケールパルス数最大値
        /// </summary>
        public int ExternalScaleResolutionMaximum => 536870912;

        /// <summary>
        /// ガントリパラメータ用 フィードバックスケール
        /// </summary>
        private int feedbackScale = 1;

        /// <summary>
        /// スケール基点位置
        /// </summary>
        public long ScaleBasePosition { get; set; }

        /// <summary>
        /// ガントリパラメータ
        ///
        /// アンプと通信用変換するための情報を保持
        /// </summary>
        public GantryParameters GantryParameters { get; private set; }

        /// <summary>
        /// true:繰り返し補正 false:新規補正
        /// </summary>
        private bool isRepeatedCorrection;

        /// <summary>
        /// アンプとの同期状態
        /// </summary>
        internal GantryManager.SyncState AmpRAMSync { get; private set; } = GantryManager.SyncState.NotSync;

        /// <summary>
        /// 一般アンプval極性
        /// </summary>
        public PolarityTypes? PolarityAxis
        {
            // Set from comm.Polarity during ReadParameter. It chooses the sign handling in every
            // conversion and the row order in SetGantryParameters, and while the axis is connected
            // a value of Both blocks conversion.
            get => polarityAxis;
            set
            {
                polarityAxis = value;
                OnPropertyChanged(() => PolarityAxis);
            }
        }

        /// <summary>
        /// 一般アンプval原点座標
        /// </summary>
        public int? HomeOffsetAxis
        {
            // Read from comm.HomeOffset. The converters subtract it (Plus) or add it (otherwise)
            // to reach amplifier positions, and fold it back in when deriving actual positions;
            // being nullable, a null value makes those lifted sums null.
            get => homeOffsetAxis;
            set
            {
                homeOffsetAxis = value;
                OnPropertyChanged(() => HomeOffsetAxis);
            }
        }

        /// <summary>
        /// サンプリング単位[um]
        /// </summary>
        public string CommandUnit => Properties.Resources.CommandUnit;

        /// <summary>
        /// ギア比のプロパティ
        /// </summary>
        public string GearRatioStr
        {
            get
            {
                // Valid gear ratios are 0.001 to 8000, the same bounds SetGantryParameters and
                // GetConvertPreventingCauses use, and outside them a resource text replaces the
                // number. For example 0.0005 shows TooLittle, 9000 shows TooLarge, and the 0 that
                // GetGearRatio returns for a zero denominator also shows TooLittle.
                double ratio = GearRatio;
                if (ratio < 0.001) {
                    return Properties.Resources.TooLittle;
                }
                if (ratio > 8000) {
                    return Properties.Resources.TooLarge;
                }

                // Math.Round with a digit count rounds midpoints to even at the fourth decimal,
                // e.g. 2.123456 shows as 2.1235; ToString uses the current culture's decimal
                // separator.
                return Math.Round(ratio, 4).ToString();
            }
        }

        /// <summary>
        /// ギア比
        /// </summary>
        public double GearRatio
        {
            get => gearRatio;
            set
            {
                // The setter notifies GearRatioStr rather than GearRatio, so bindings to the
                // formatted text refresh when ReadParameter stores a new ratio.
                gearRatio = value;
                OnPropertyChanged(() => GearRatioStr);
            }
        }

        /// <summary>
        /// 投影変換が完了したか(true:完了 false:未完了)
        /// </summary>
        public bool IsConversion { get; set; }

        /// <summary>
        /// APSアンプと通信実行可否
        /// </summary>
        public bool IsConnectedAxis => comm.IsConnected;

        /// <summary>
        /// フィードバックスケール
        /// </summary>
        public int FeedbackScale
        {
            get => feedbackScale;
            set
            {
                // Filled by ReadParameter for linear motor types only. ConvertLinear divides by
                // it, and GetConvertPreventingCauses refuses conversion for linear types while it
                // is below 1.
                feedbackScale = value;
                OnPropertyChanged(() => FeedbackScale);
            }
        }

        /// <summary>
        /// 編集エリアの表示
        /// </summary>
        public Visibility ParameterAreaVisibility
        {
            get
            {
                // motorType and controlMode stay -1 until ReadParameter reads them, so the editing
                // area is hidden before a successful read. A rotary type (0) also needs its
                // control mode, while any other value read, including unsupported ones, shows the
                // area.
                if (motorType == -1 || (motorType == 0 && controlMode == -1)) {
                    return Visibility.Collapsed;
                }
                return Visibility.Visible;
            }
        }

        /// <summary>
        /// 直線型
        /// </summary>
        public bool IsLinear
        {
            get
            {
                // Types 1, 2 and 3 take the linear path here, in ReadParameter, in
                // ConversionCommandExec and in IsMatchCorrectionConditions alike.
                return motorType == 1 || motorType == 2 || motorType == 3;
            }
        }

        /// <summary>
        /// セミクローズド
        /// </summary>
        public bool IsSemiClosed
        {
            get
            {
                // Rotary with control mode 0, the same pair ConversionCommandExec uses to pick
                // ConvertRotarySemiClosed.
                return motorType == 0 && controlMode == 0;
            }
        }

        /// <summary>
        /// フルクローズド
        /// </summary>
        public bool IsFullClosed
        {
            get
            {
                // Rotary with control mode 6, the pair that selects ConvertRotaryFullClosed; a
                // rotary axis in any other mode makes ReadParameter return 1.
                return motorType == 0 && controlMode == 6;
            }
        }

        /// <summary>
        /// 初期状態で通算補正が設定されているか
        /// </summary>
        public bool IsEnabledCorrection { get; set; }

        /// <summary>
        /// エンコーダ分解能
        /// </summary>
        public int EncResolution
        {
            get => encResolution;
            private set
            {
                // Only ReadParameter sets it, and only for rotary semi-closed axes. It scales
                // positions and correction quantities in ConvertRotarySemiClosed and
                // IsMatchCorrectionConditions, and starts at 1.
                encResolution = value;
                OnPropertyChanged(() => EncResolution);
            }
        }
        /// <summary>
        /// 選択行
        /// </summary>
        public LaserInterferometerItem SelectedLaserInterferometerItem
        {
            get => selectedLaserInterferometerItem;
            set
            {
                selectedLaserInterferometerItem = value;
                OnPropertyChanged(() => SelectedLaserInterferometerItem);
            }
        }

        /// <summary>
        /// true:繰り返し補正が適用される  
        /// false:新規補正が適用される
        /// </summary>
        public bool IsRepeatedCorrection { get; set; }

        /// <summary>
        /// Comm変更イベント
        /// </summary>
        public IComm Comm
        {
            set
            {
                // Replaces the driver. IsConnectedAxis, ReadParameter and GetGearRatio read comm
                // at call time, so every later call uses the new driver.
                comm = value;
            }
        }

        #endregion

        /// <summary>
        /// ViewModelのコンストラクタ
        /// </summary>
        public LaserInterferometerPageVm(GantryWindowVm vm, IComm comm, int axisNo)
        {
            gantryWindowVm = vm;
            this.comm = comm;
            // axisNo picks the axis for GantryManager reads and writes, and the label in messages:
            // 0 gives Axis1, any other value Axis2.
            this.axisNo = axisNo;
            // Only Load, Read and Write get can-execute checks. Load's always returns true, and
            // Write's depends on IsConversion, AmpRAMSync and the row count, so code that changes
            // those calls WriteCommand.RaiseCanExecuteChanged.
            LoadCommand = new DelegateCommand(LoadCommandExec, CanLoadCommandExec);
            CsvFormatSaveCommand = new DelegateCommand(CsvFormatSaveCommandExec);
            SelectIsMatchCommand = new DelegateCommand(SelectIsMatchCommandExec);
            SelectIsNotMatchCommand = new DelegateCommand(SelectIsNotMatchCommandExec);
            ConversionCommand = new DelegateCommand(ConversionCommandExec);
            ReadCommand = new DelegateCommand(ReadCommandExec, CanReadCommandExec);
            WriteCommand = new DelegateCommand(WriteCommandExec, CanWriteCommandExec);
        }

        #region DelegateCommand
        /// <summary>
        /// csvファイル読込み
        /// </summary>
        public DelegateCommand LoadCommand { get; private set; }

        /// <summary>
        /// csvフォーマット保存コマンド
        /// </summary>
        public DelegateCommand CsvFormatSaveCommand { get; private set; }
        /// <summary>
        /// 計測ツールと搭載方向一致選択
        /// </summary>
        public DelegateCommand SelectIsMatchCommand { get; private set; }

        /// <summary>
        /// 計測ツールと搭載方向不一致選択
        /// </summary>
        public DelegateCommand SelectIsNotMatchCommand { get; private set; }

        /// <summary>
        /// 投影変換
        /// </summary>
        public DelegateCommand ConversionCommand { get; private set; }

        /// <summary>
        /// 書込み
        /// </summary>
        public DelegateCommand WriteCommand { get; private set; }

        /// <summary>
        /// 読込み
        /// </summary>
        public DelegateCommand ReadCommand { get; private set; }

        #endregion

        #region イベント

        /// <summary>
        /// アラーとダイアログ
        /// </summary>
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;

        /// <summary>
        /// アラーとダイアログ
        /// </summary>
        public MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.OK)
        {
            // The event is raised synchronously. The view's handler shows the dialog and reports
            // the user's choice by setting Result on the same args object, which is what this
            // returns.
            ShowMessageArgs messageArgs = new ShowMessageArgs { Message = message, Type = type };
            ShowMessageDialogEvent?.Invoke(this, messageArgs);

            return messageArgs.Result;
        }

        #endregion

        #region オーバーライド

        /// <summary>
        /// 内容が変更された時に表示を更新する
        /// </summary>
        public override void ParameterChanged()
        {
            // Called after SetGantryParameters in both the read and the write path, so the many
            // auto-properties without their own notification are refreshed too.
            RaiseAllPropertyChanged();
        }

        #endregion

        #region メソッド

        /// <summary>
        /// ガントリParameters情報を作成する
        /// </summary>
        public void CreateGantryParameters(out GantryParameters parameters)
        {
            // 補正カーブポイント点数(GantryParameters. Count)
            parameters = new GantryParameters();
            // Only rows with an AmpConvertPosition count, and indexing 0..count-1 assumes they are
            // the leading rows; at least one such row is needed. Whichever end row has the smaller
            // AmpConvertPosition becomes StartPosition, and the pulses are listed from that end.
            // E.g. converted positions 300, 200, 100 give StartPosition 100 and the pulses of rows
            // 2, 1, 0.
            int count = LaserInterferometerItems.Count(x => x.AmpConvertPosition.HasValue);
            // The Plus and Minus branches choose the same order. With any other polarity no branch
            // runs, so Values stays empty and StartPosition keeps its default while Count is still
            // set below.
            if (PolarityAxis == PolarityTypes.Plus
                && LaserInterferometerItems[0].AmpConvertPosition < LaserInterferometerItems[count - 1].AmpConvertPosition) {
                parameters.StartPosition = LaserInterferometerItems[0].AmpConvertPosition.Value;
                for (int i = 0; i < count; i++) {
                    parameters.Values.Add(LaserInterferometerItems[i].CorrectionConvertPulse.Value);
                }
            }
            else if (PolarityAxis == PolarityTypes.Plus) {
                // Walking from the last row keeps each pulse paired with its position when the
                // curve starts at the far end.
                parameters.StartPosition = LaserInterferometerItems[count - 1].AmpConvertPosition.Value;
                for (int i = 0; i < count; i++) {
                    parameters.Values.Add(LaserInterferometerItems[count - 1 - i].CorrectionConvertPulse.Value);
                }
            }
            else if (PolarityAxis == PolarityTypes.Minus
                && LaserInterferometerItems[0].AmpConvertPosition < LaserInterferometerItems[count - 1].AmpConvertPosition) {
                parameters.StartPosition = LaserInterferometerItems[0].AmpConvertPosition.Value;
                for (int i = 0; i < count; i++) {
                    parameters.Values.Add(LaserInterferometerItems[i].CorrectionConvertPulse.Value);
                }
            }
            else if (PolarityAxis == PolarityTypes.Minus) {
                parameters.StartPosition = LaserInterferometerItems[count - 1].AmpConvertPosition.Value;
                for (int i = 0; i < count; i++) {
                    parameters.Values.Add(LaserInterferometerItems[count - 1 - i].CorrectionConvertPulse.Value);
                }
            }
            // データ数はアンプを基準とする
            parameters.Count = count;
            // Step is the absolute gap between the first two rows' CalcAmpConvertPosition,
            // truncated to int, e.g. -500 and -1500 give 1000. The converters space consecutive
            // rows revStep apart, so this recovers that spacing, and a single point gets a step of
            // 1.
            if (parameters.Count == 1) {
                parameters.Step = 1;
            }
            else {
                // 点間隔
                parameters.Step = (int)Math.Abs(LaserInterferometerItems[1].CalcAmpConvertPosition.Value - LaserInterferometerItems[0].CalcAmpConvertPosition.Value);

            }
        }

        /// <summary>
        /// ガントリパラメータ情報を画面に表示する。
        /// </summary>
        public void SetGantryParameters(GantryParameters gantryParameters)
        {
            // ガントリparameters生成
            if (gantryParameters == null) { return; }
            // Kept for IsMatchCorrectionConditions, which compares its Step with the step a fresh
            // conversion would produce.
            GantryParameters = gantryParameters;
            // The curve is first rebuilt in a scratch list of Count rows and then merged into the
            // grid, so CSV columns already in the grid are kept.
            ObservableCollection<LaserInterferometerItem> itemEnumerable = new ObservableCollection<LaserInterferometerItem>();

            for (int i = 0; i < GantryParameters.Count; i++) {
                LaserInterferometerItem extraItem = new LaserInterferometerItem();
                itemEnumerable.Add(extraItem);
            }

            for (int i = 0; i < itemEnumerable.Count; i++) {
                int updateIndex;   // 格納先
                // Points go in forward order for (match, Plus) or (mismatch, Minus), otherwise
                // reversed. E.g. StartPosition 1000, Step 500, Count 3 reversed: i = 0 lands in
                // row 2 with 1000 and i = 2 in row 0 with 2000, each keeping its own Values[i].
                if ((IsMatchDirection && PolarityAxis == PolarityTypes.Plus)
                 || (!IsMatchDirection && PolarityAxis == PolarityTypes.Minus)) {

                    updateIndex = i;
                }
                else {
                    updateIndex = GantryParameters.Count - i - 1;
                }
                // アンプ位置
                itemEnumerable[updateIndex].CalcAmpPosition = GantryParameters.StartPosition + (double)GantryParameters.Step * i;
                // Correction Pulse
                itemEnumerable[updateIndex].CalcCorrectionPulse = GantryParameters.Values[i];

                // 実座標とCorrection Valueの計算
                // ギア比が有効な場合
                if (GearRatio >= 0.001 && GearRatio <= 8000) {
                    // Actual positions and correction values are derived only for a usable gear
                    // ratio, the same 0.001 to 8000 window as GearRatioStr; otherwise they are not
                    // computed.
                    ConvertToActualParameters(itemEnumerable[updateIndex], GearRatio);
                }
            }

            //計算したデータをDataGridのデータソースに反映する

            int maxCount = Math.Max(itemEnumerable.Count, LaserInterferometerItems.Count);
            // Merging by index has three cases: rows past the amplifier data, new rows past the
            // grid, and rows present in both. In every case only amplifier-side columns are
            // written, and Position and CorrectionQuantity are left alone.
            for (int i = 0; i < maxCount; i++) {
                // データ四角から読み込んだデータの方が多い
                if (i >= itemEnumerable.Count) {
                    // A row with measurement data keeps it and loses only its amplifier values. A
                    // row with neither is marked with No = null and removed after the loop, so
                    // indices stay valid while iterating.
                    if (LaserInterferometerItems[i].Position.HasValue) {
                        // 計測ツールのデータ有のみ
                        // 計算値表示項目は空に
                        LaserInterferometerItems[i].CalcAmpPosition = null;
                        LaserInterferometerItems[i].ReadAmpPosition = null;

                        LaserInterferometerItems[i].CalcActualPosition = null;
                        LaserInterferometerItems[i].CalcCorrectionPulse = null;
                        LaserInterferometerItems[i].ReadCorrectionPulse = null;
                        LaserInterferometerItems[i].CalcCorrectionValue = null;
                    }
                    else {
                        // 計測ツールのデータも無
                        // 行自体を削除
                        LaserInterferometerItems[i].No = null;
                    }
                }
                else if (i >= LaserInterferometerItems.Count) {
                    // 読み込んだデータより、アンプから取得したデータが多い
                    // 計算値表示項目のみデータ表示
                    LaserInterferometerItems.Add(new LaserInterferometerItem());
                    // Numbering continues as i + 1, matching the 1-based No that LoadCommandExec
                    // gives new rows.
                    LaserInterferometerItems[i].No = i + 1;
                    LaserInterferometerItems[i].CalcAmpPosition = itemEnumerable[i].CalcAmpPosition;
                    LaserInterferometerItems[i].ReadAmpPosition = itemEnumerable[i].AmpPosition;

                    LaserInterferometerItems[i].CalcActualPosition = itemEnumerable[i].CalcActualPosition;
                    LaserInterferometerItems[i].CalcCorrectionPulse = itemEnumerable[i].CalcCorrectionPulse;
                    LaserInterferometerItems[i].ReadCorrectionPulse = itemEnumerable[i].CorrectionPulse;
                    LaserInterferometerItems[i].CalcCorrectionValue = itemEnumerable[i].CalcCorrectionValue;
                }
                else {
                    // 通常
                    // 計算値表示項目のみ格納
                    LaserInterferometerItems[i].CalcAmpPosition = itemEnumerable[i].CalcAmpPosition;
                    LaserInterferometerItems[i].ReadAmpPosition = itemEnumerable[i].AmpPosition;

                    LaserInterferometerItems[i].CalcActualPosition = itemEnumerable[i].CalcActualPosition;
                    LaserInterferometerItems[i].CalcCorrectionPulse = itemEnumerable[i].CalcCorrectionPulse;
                    LaserInterferometerItems[i].ReadCorrectionPulse = itemEnumerable[i].CorrectionPulse;
                    LaserInterferometerItems[i].CalcCorrectionValue = itemEnumerable[i].CalcCorrectionValue;

                }

            }
            // 読込んだ計測ツールのデータ無 & アンプ位置データ無の行削除
            while (LaserInterferometerItems.FirstOrDefault(x => x.No == null) != null) {
                // FirstOrDefault runs again on each pass, so all rows marked with No = null are
                // removed one at a time. Marking first and removing afterwards keeps the index
                // loop above from shifting.
                LaserInterferometerItems.Remove(LaserInterferometerItems.FirstOrDefault(x => x.No == null));
            }
            // The grid now matches the amplifier, which keeps CanWriteCommandExec false until
            // ConversionCommandExec sets the state back to NotSync.
            AmpRAMSync = GantryManager.SyncState.SyncRAM_SyncEEP;
            // LaserInterferometerItems is an auto-property, so its change is raised by hand here.
            OnPropertyChanged(() => LaserInterferometerItems);
            WriteCommand.RaiseCanExecuteChanged();
            // Marks the read as done for GetConvertPreventingCauses; ReadParameter clears it again
            // only on its -1 paths.
            isRead = true;

        }

        /// <summary>
        /// 読込み処理内容
        /// </summary>
        public int ReadParameter(out GantryParameters gantryParameters)
        {
            // アンプからパラメータ読込み
            if (!GantryManager.Instance.ReadLaserParams(axisNo, out gantryParameters, out bool isEnabledCorrection)) {
                // A failed amplifier read returns -1 before any axis state below is touched,
                // leaving the previous polarity, offset and ratio in place.
                isRead = false;
                return -1;
            }

            // Return codes: -1 for a failed read, 1 for a rotary axis whose control mode is
            // neither 0 nor 6, 2 for an unknown motor type, 0 otherwise. gantryParameters comes
            // straight from ReadLaserParams, so callers still receive it with codes 1 and 2.
            // Values set from here on are stored even when a later step returns an error, on
            // whatever thread calls this, which is a pool thread when the commands run it through
            // Task.Run.
            IsEnabledCorrection = isEnabledCorrection;
            // 一般アンプval極性
            PolarityAxis = comm.Polarity;
            // 一般アンプval原点座標
            HomeOffsetAxis = comm.HomeOffset;

            // ギア比の取得
            GearRatio = GetGearRatio();

            // 座標形の読込み
            if (!comm.GetMotorType(out motorType)) {
                isRead = false;
                return -1;
            }

            // Only rotary axes need a control mode. Mode 0 also loads the encoder resolution and
            // mode 6 needs nothing more; any other mode returns 1 with motorType and controlMode
            // already stored.
            if (motorType == 0) {   // 回転型
                if (!comm.GetControlMode(out controlMode)) {
                    isRead = false;
                    return -1;
                }
                if (controlMode == 0) {   // セミクローズド
                    EncResolution = comm.EncResolution;
                }
                else if (controlMode != 6) {   // フルクローズド以外
                    // 制御モードエラー
                    return 1;
                }

            }
            else if (motorType == 1 || motorType == 2 || motorType == 3) {   // 直線型
                // フィードバックスケール
                comm.GetParameter(9, 1, out int feedbackScale);
                // FeedbackScale takes the out value as given; a value below 1 is caught later by
                // GetConvertPreventingCauses, not here.
                FeedbackScale = feedbackScale;
            }
            else {
                // 回転型でも直線型でもない
                return 2;
            }

            return 0;
        }

        /// <summary>
        /// 書き込み処理内容
        /// </summary>
        public async System.Threading.Tasks.Task<bool> WriteParameter()
        {
            // Both writes run on a pool thread while the splash is shown. Failures marshal back
            // with Dispatcher.Invoke to close the splash and show the error, then return false.
            gantryWindowVm.ShowSplashDialog(Properties.Resources.MsgWriteAmp);
            bool result = await System.Threading.Tasks.Task.Run(() =>
            {
                // The curve is rebuilt from the grid's converted columns on this thread, so it
                // needs a finished conversion in the grid.
                CreateGantryParameters(out GantryParameters parameters);
                // RAMへ書き込み
                if (!GantryManager.Instance.WriteLaserParams(axisNo, parameters,
                    GantryParameters.WriteTypes.Ram)) {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        gantryWindowVm.CloseSplashDialog();
                        ShowMessageDialog(string.Format(Properties.Resources.MsgErrorFailedWriteAmp,
                            axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2),
                            MessageDialog.MessageTypes.OK);
                    }
                    );
                    return false;
                }
                // RAM now holds the new curve. If the EEPROM write below fails, the state stays
                // SyncRAM, which CanWriteCommandExec does not treat as fully written.
                AmpRAMSync = GantryManager.SyncState.SyncRAM;

                // EEPROMへ書き込み
                if (!GantryManager.Instance.WriteLaserParams(axisNo, parameters,
                    GantryParameters.WriteTypes.Eeprom)) {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        gantryWindowVm.CloseSplashDialog();
                        ShowMessageDialog(string.Format(Properties.Resources.MsgErrorFailedWriteAmp,
                            axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2),
                            MessageDialog.MessageTypes.OK);
                    }
                    );
                    return false;
                }

                return true;
            });

            if (!result) {
                return false;
            }

            // Only after both writes does the state become SyncRAM_SyncEEP. The amplifier is then
            // read back so the grid shows what it actually holds.
            gantryWindowVm.CloseSplashDialog();
            AmpRAMSync = GantryManager.SyncState.SyncRAM_SyncEEP;
            gantryWindowVm.ShowSplashDialog(Properties.Resources.MsgReadAmp);

            // アンプから読込み処理
            GantryParameters gantryParameters = new GantryParameters();
            // gantryParameters is a local filled through the out argument inside the lambda, so it
            // holds the read result once the await returns.
            int isError = await System.Threading.Tasks.Task.Run(() => ReadParameter(out gantryParameters));

            // 読み込みエラー
            if (isError != 0) {
                // On -1 the splash is closed and the failed read is reported. Codes 1 and 2 hand a
                // control-mode or motor-type message to GantryErrorClose without closing the
                // splash here. Every nonzero code returns false before the grid is refreshed.
                switch (isError) {
                    // 読み込み失敗
                    case -1:
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            gantryWindowVm.CloseSplashDialog();
                            ShowMessageDialog(
                                string.Format(Properties.Resources.MsgErrorFailedRead,
                                    axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2)
                                    , MessageDialog.MessageTypes.OK);
                        }
                        );
                        return false;

                    // 制御モードエラー
                    case 1:
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            gantryWindowVm.GantryErrorClose(string.Format(Properties.Resources.MsgErrorControlMode,
                                            axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2));
                        }
                        );
                        break;

                    // 座標形エラー
                    case 2:
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            gantryWindowVm.GantryErrorClose(string.Format(Properties.Resources.MsgErrorMotorType,
                                            axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2));
                        }
                        );
                        break;
                }
                return false;
            }

            // The grid and all bindings are refreshed only when a curve came back.
            if (gantryParameters != null) {
                SetGantryParameters(gantryParameters);
                ParameterChanged();
            }

            // Reached only after both writes and a clean read-back.
            gantryWindowVm.CloseSplashDialog();
            return true;
        }

        /// <summary>
        /// 画面情報を投影変換前に戻す
        /// </summary>
        public void ClearConvertData()
        {
            // Only the four converted columns are cleared, so loaded measurements and read
            // amplifier data stay. Resetting IsConversion disables writing until the next
            // conversion.
            foreach (LaserInterferometerItem items in LaserInterferometerItems) {
                items.CalcActualConvertPosition = null;
                items.CalcAmpConvertPosition = null;
                items.CalcCorrectionConvertValue = null;
                items.CalcCorrectionConvertPulse = null;
            }
            IsConversion = false;
            WriteCommand.RaiseCanExecuteChanged();
        }
        #endregion

        #region コマンド実行条件
        /// <summary>
        /// 書込みコマンド実行条件
        /// </summary>
        private bool CanWriteCommandExec()
        {
            // Writing needs a connection, a grid that doesn't already match both RAM and EEPROM,
            // at least one row, and a finished conversion. E.g. right after a successful read or
            // write AmpRAMSync is SyncRAM_SyncEEP, so this returns false.
            if (!IsConnectedAxis) {
                return false;
            }
            if (AmpRAMSync == GantryManager.SyncState.SyncRAM_SyncEEP) {
                return false;
            }
            if (LaserInterferometerItems.Count == 0) {
                return false;
            }

            return IsConversion;
        }

        /// <summary>
        /// 読込みコマンド実行
        /// </summary>
        private bool CanReadCommandExec()
        {
            return IsConnectedAxis;
        }

        /// <summary>
        /// csvロードコマンド実行条件
        /// </summary>
        /// <returns>true：実行可能 false:実行不可</returns>
        private bool CanLoadCommandExec()
        {
            // Loading is always allowed; a pending conversion is handled inside LoadCommandExec by
            // a confirmation.
            return true;
        }

        #endregion

        #region コマンド実行
        /// <summary>
        /// csvファイル読込みコマンド
        /// </summary>
        private void LoadCommandExec()
        {
            // 投影変換後に読込んだ場合
            if (IsConversion) {
                // The user must confirm discarding the conversion. Anything but Yes cancels, and
                // Yes clears the converted columns before the file dialog opens.
                if (ShowMessageDialog(
                        Properties.Resources.MsgCheckClearConversionResult
                        , MessageDialog.MessageTypes.Question) != MessageBoxResult.Yes) {
                    return;
                }
                ClearConvertData();
            }

            // ファイルダイアログを出す
            OpenFileDialog openFileDialog = new OpenFileDialog()
            {
                Filter = Properties.Resources.DefaultCsv
            };
            // ShowDialog returns bool?, so a cancelled or closed dialog (false or null) ends the
            // command.
            if (openFileDialog.ShowDialog() != true) {
                return;
            }

            // 開く
            int errState = GantryManager.Instance.LoadLaserFile(openFileDialog.FileName, out ObservableCollection<LaserInterferometerItem> replaceLaserInterferometerItems);
            // 開けない
            if (errState == -1) {
                ShowMessageDialog(
                    Properties.Resources.MsgErrorFailedLoadFile
                    , MessageDialog.MessageTypes.OK);
                return;
            }
            // 1024ﾃﾞｰﾀ以上
            if (errState == 1) {
                // Code 1 only informs; the items the file returned are still merged below.
                ShowMessageDialog(
                    Properties.Resources.MsgInfoOverDataCount
                    , MessageDialog.MessageTypes.OK);
            }
            //読み込んだファイルの内容をDataGridのデータソースに反映する
            int maxCount = Math.Max(replaceLaserInterferometerItems.Count, LaserInterferometerItems.Count);
            // The merge mirrors SetGantryParameters from the other side: only Position and
            // CorrectionQuantity are written. Rows past the file's end keep their amplifier data,
            // unless they have no ReadAmpPosition, in which case they are removed.
            for (int i = 0; i < maxCount; i++) {
                if (i >= replaceLaserInterferometerItems.Count) {
                    // 現在のアイテムが置き換えアイテムよりも多い場合
                    if (LaserInterferometerItems[i].ReadAmpPosition == null) {
                        // アンプ位置データも無
                        // 行自体を削除
                        LaserInterferometerItems[i].No = null;
                    }
                    else {
                        LaserInterferometerItems[i].Position = null;
                        LaserInterferometerItems[i].CorrectionQuantity = null;
                    }
                }
                else if (i >= LaserInterferometerItems.Count) {
                    // 現在のアイテムが置き換えアイテムよりも少ない場合
                    LaserInterferometerItems.Add(new LaserInterferometerItem());
                    // New rows get a 1-based No so the removal pass below, which looks for No ==
                    // null, keeps them.
                    LaserInterferometerItems[i].No = i + 1;
                    LaserInterferometerItems[i].Position = replaceLaserInterferometerItems[i].Position;
                    LaserInterferometerItems[i].CorrectionQuantity = replaceLaserInterferometerItems[i].CorrectionQuantity;
                }
                else {
                    LaserInterferometerItems[i].Position = replaceLaserInterferometerItems[i].Position;
                    LaserInterferometerItems[i].CorrectionQuantity = replaceLaserInterferometerItems[i].CorrectionQuantity;
                }
            }
            // 読込んだ計測ツールのデータ無 アンプ位置データ無の行削除
            while (LaserInterferometerItems.FirstOrDefault(x => x.No == null) != null) {
                LaserInterferometerItems.Remove(LaserInterferometerItems.FirstOrDefault(x => x.No == null));
            }
            OnPropertyChanged(() => LaserInterferometerItems);
            WriteCommand.RaiseCanExecuteChanged();
            // This resets GantryManager.Instance.AmpRAMSync, the manager's state, not this page's
            // AmpRAMSync property.
            GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;
            gantryWindowVm.UpdateButtonEnabled();

            // Only the file name, without its folder, is shown on the page.
            CsvFileName = Path.GetFileName(openFileDialog.FileName);
            OnPropertyChanged(() => CsvFileName);
            // csvロード判定　true：読込み済み
            isLoaded = true;

        }

        /// <summary>
        /// csvフォーマット保存コマンド
        /// </summary>
        private void CsvFormatSaveCommandExec()
        {
            // 保存
            SaveFileDialog saveFileDialog = new SaveFileDialog()
            {
                FileName = "format.csv",
                Filter = Properties.Resources.DefaultCsv
            };

            if (saveFileDialog.ShowDialog() != true) {

                return;
            }

            // csvフォーマットファイルコピー
            var formatPath = Environment.CurrentDirectory + @"\csv\format.csv";
            // csvフォーマットファイルチェック
            if (!File.Exists(formatPath)) {
                // csvフォーマットファイルエラー　メッセージ表示
                ShowMessageDialog(
                    Properties.Resources.MsgErrorFailedNotFoundCsvFormatFile
                    , MessageDialog.MessageTypes.OK);
                return;
            }
            try {
                // Copy overwrites an existing file the user picked, and the write time is then set
                // to now so the saved file shows when it was saved. Any exception from either call
                // ends in the same error message.
                File.Copy(formatPath, saveFileDialog.FileName, true);
                File.SetLastWriteTime(saveFileDialog.FileName, DateTime.Now);
            }
            catch (Exception) {
                // csvフォーマットファイル保存時エラー　メッセージ表示
                ShowMessageDialog(
                            Properties.Resources.MsgErrorFailedCsvFormatSaveFile, MessageDialog.MessageTypes.OK);
            }

        }

        /// <summary>
        /// 計測ツールと搭載方向一致選択コマンド
        /// </summary>
        private void SelectIsMatchCommandExec()
        {
            // Each direction command acts only on an actual change, so ReverseData runs once per
            // flip and choosing the current option again doesn't reverse the rows back.
            if (!IsMatchDirection) {
                IsMatchDirection = true;
                OnPropertyChanged(() => IsMatchDirection);

                ReverseData();
            }
        }

        /// <summary>
        /// 計測ツールと搭載方向不一致選択コマンド
        /// </summary>
        private void SelectIsNotMatchCommandExec()
        {
            if (IsMatchDirection) {
                IsMatchDirection = false;
                OnPropertyChanged(() => IsMatchDirection);

                ReverseData();
            }
        }

        /// <summary>
        /// 投影変換コマンド
        /// </summary>
        private async void ConversionCommandExec()
        {
            // 変換開始できない原因をピックアップ
            string[] preventingCauses = GetConvertPreventingCauses().ToArray();

            // 変換開始できない原因のメッセージ
            if (preventingCauses.Any()) {
                // All blocking causes are collected first and shown together as bullet lines.
                // ToArray runs the lazy iterator once, so each check is evaluated a single time.
                ShowMessageDialog(Properties.Resources.MsgErrorCantStartConvert + "\n" +
                                       string.Join("\n", preventingCauses.Select(x => "・" + x)),
                                       MessageDialog.MessageTypes.OK);
                return;
            }

            // 補正有効状態
            if (!IsEnabledCorrection) {
                // 補正無し
                isRepeatedCorrection = false;
            }
            else {
                // 補正有り
                // 妥当な点数の補正カーブが出力されていて、補正が繰り返しだったら
                if (IsMatchCorrectionConditions()) {
                    // With correction already enabled, a repeated correction is offered only when
                    // IsMatchCorrectionConditions finds the amplifier curve lines up with this
                    // measurement. Yes adds the read pulses, No starts anew, and any other answer
                    // stops; otherwise the user may only confirm a new correction or stop.
                    switch (ShowMessageDialog(
                        Properties.Resources.MsgCheckRepeatedCorrection, MessageDialog.MessageTypes.YesNoCancel)) {
                        case MessageBoxResult.Yes:
                            isRepeatedCorrection = true;
                            break;
                        case MessageBoxResult.No:
                            isRepeatedCorrection = false;
                            break;
                        default:
                            return; // 処理を中止する
                    }
                }
                else if (ShowMessageDialog(
                    Properties.Resources.MsgCheckNewCorrection
                    , MessageDialog.MessageTypes.Question) == MessageBoxResult.Yes) {
                    isRepeatedCorrection = false;
                }
                else {
                    return; // 処理を中止する
                }
            }

            if (motorType == 0 &&   // 回転型
                controlMode == 0) {  // セミクローズド
                // The converters return 0 on success, 1 when an amplifier position leaves int
                // range and 2 when a correction pulse does; 1 picks the position message and
                // anything else the value message. They work on copies, so a failed conversion
                // leaves the grid unchanged.
                int resultConvert = ConvertRotarySemiClosed();
                if (resultConvert != 0) {
                    ShowMessageDialog(string.Format(Properties.Resources.MsgErrorConversion,
                        resultConvert == 1 ?
                        Properties.Resources.MsgErrorConvertPosition : Properties.Resources.MsgErrorConvertValue),
                        MessageDialog.MessageTypes.OK);
                    return;
                }
            }
            else if (motorType == 0 &&   // 回転型
                     controlMode == 6) {  // フルクローズド
                int resultConvert = ConvertRotaryFullClosed();
                if (resultConvert != 0) {
                    ShowMessageDialog(string.Format(Properties.Resources.MsgErrorConversion,
                      resultConvert == 1 ?
                      Properties.Resources.MsgErrorConvertPosition : Properties.Resources.MsgErrorConvertValue),
                      MessageDialog.MessageTypes.OK);
                    return;
                }
            }
            else if (motorType == 1 ||  // リニア
                     motorType == 2 ||  // リニア
                     motorType == 3) {  // リニア
                var resultConvert = ConvertLinear();
                if (resultConvert != 0) {
                    ShowMessageDialog(string.Format(Properties.Resources.MsgErrorConversion,
                       resultConvert == 1 ?
                       Properties.Resources.MsgErrorConvertPosition : Properties.Resources.MsgErrorConvertValue),
                       MessageDialog.MessageTypes.OK);
                    return;
                }
            }
            // The decision is copied to the public IsRepeatedCorrection only once conversion has
            // got this far, so a failed conversion leaves the shown value as it was.
            IsConversion = true;
            IsRepeatedCorrection = isRepeatedCorrection;

            OnPropertyChanged(() =>
               IsRepeatedCorrection);
            // The converters replace the LaserInterferometerItems collection through an
            // auto-property, so the grid learns of the new collection only from this notification.
            OnPropertyChanged(() => LaserInterferometerItems);
            gantryWindowVm.UpdateButtonEnabled();
            // アンプと画面でガントリパラメータが違うので、書込み状態も不一致にする
            AmpRAMSync = GantryManager.SyncState.NotSync;
            // メッセージボックス表示
            if (ShowMessageDialog(Properties.Resources.MsgConfirmWriteConversionResult,
                MessageDialog.MessageTypes.Question) == MessageBoxResult.Yes) {

                // AmpRAMSync was set to NotSync above, so declining here still leaves the Write
                // command available later; the write's own read-back sets the state again.
                await WriteParameter();
            }

            // Re-queried after the optional write so the Write button reflects the final
            // IsConversion and AmpRAMSync.
            WriteCommand.RaiseCanExecuteChanged();

        }

        /// <summary>
        /// 読込みコマンド実行
        /// </summary>
        private async void ReadCommandExec()
        {
            // Reading replaces the amplifier columns the conversion was based on, so the user must
            // first agree to clear the converted columns; anything but Yes cancels.
            if (IsConversion) {
                if (ShowMessageDialog(
                    Properties.Resources.MsgCheckClearConversionResult
                    , MessageDialog.MessageTypes.Question) != MessageBoxResult.Yes) {
                    return;
                }
                // 投影変換後だった場合に元に戻す
                ClearConvertData();
            }
            // 経過表示
            gantryWindowVm.ShowSplashDialog(Properties.Resources.MsgReadAmp);

            // アンプから読み込み処理
            GantryParameters gantryParameters = new GantryParameters();
            // ReadParameter runs on a pool thread, and gantryParameters is filled through the
            // captured out argument.
            int resultRead = await System.Threading.Tasks.Task.Run(() => ReadParameter(out gantryParameters));

            // read結果判定
            if (resultRead == -1) {
                Application.Current.Dispatcher.Invoke(() =>
                {
                    gantryWindowVm.CloseSplashDialog();
                    ShowMessageDialog(
                        string.Format(Properties.Resources.MsgErrorFailedRead,
                            axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2)
                            , MessageDialog.MessageTypes.OK);
                }
                );
                return;
            }
            else if (resultRead == 1) {
                // Codes 1 and 2 report through GantryErrorClose but, unlike -1, do not return, so
                // the curve that was read is still shown below.
                Application.Current.Dispatcher.Invoke(() =>
                {
                    gantryWindowVm.GantryErrorClose(string.Format(Properties.Resources.MsgErrorControlMode,
                                    axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2));

                }
                );
            }
            else if (resultRead == 2) {
                Application.Current.Dispatcher.Invoke(() =>
                {
                    gantryWindowVm.GantryErrorClose(string.Format(Properties.Resources.MsgErrorMotorType,
                                    axisNo == 0 ? Properties.Resources.Axis1 : Properties.Resources.Axis2));
                }
                );
            }

            if (gantryParameters != null) {
                SetGantryParameters(gantryParameters);
                ParameterChanged();
            }

            // The splash is closed on every path that reaches here, codes 1 and 2 included.
            gantryWindowVm.CloseSplashDialog();

        }

        /// <summary>
        /// 書込みコマンド実行
        /// </summary>
        private async void WriteCommandExec()
        {
            // The can-execute check is re-queried once the write and its read-back have finished,
            // since AmpRAMSync has changed.
            await WriteParameter();
            WriteCommand.RaiseCanExecuteChanged();

        }
        #endregion

        #region 変換

        /// <summary>
        /// 回転型・セミクローズド投影変換
        /// </summary>
        private int ConvertRotarySemiClosed()
        {
            // Results go into copies of each row in dataList, and the grid collection is replaced
            // only after every row passes its range checks.
            ObservableCollection<LaserInterferometerItem> dataList = new ObservableCollection<LaserInterferometerItem>();

            LaserInterferometerItem[] amppos = new LaserInterferometerItem[2];
            // The first two measured positions define the point grid in pulses as position /
            // BallScrewPitch × EncResolution, e.g. 0 and 5 with pitch 10 and resolution 10000 give
            // 0 and 5000. This needs at least two rows, and both must have a Position.
            amppos[0] = new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value / BallScrewPitch * EncResolution };
            amppos[1] = new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value / BallScrewPitch * EncResolution };

            // With Minus polarity both reference points are negated before the spacing is taken.
            if (PolarityAxis == PolarityTypes.Minus) {
                amppos[0].CalcAmpConvertPosition *= -1;
                amppos[1].CalcAmpConvertPosition *= -1;
            }

            // 偏差
            var revStep = (int)(amppos[1].AmpConvertPosition - amppos[0].AmpConvertPosition);
            // revStep is the difference of the two points' AmpConvertPosition truncated to int.
            // diff is how far it falls from the exact difference of their calculated positions,
            // and diffPlusOne scales that by 1 + |first point / revStep|. E.g. revStep 333 with
            // calculated points 666.8 and 1000.2 gives diff -0.4, a factor of about 3.0024, and
            // -1.20 before rounding.
            var diff = (double)(revStep - (amppos[1].CalcAmpConvertPosition - amppos[0].CalcAmpConvertPosition));   // 偏差計算（10桁の概算式かつ表示桁下げてるの）
            double diffPlusOne = diff * (1 + Math.Abs((double)(amppos[0].CalcAmpConvertPosition) / revStep));
            // Negative values round with Floor(x + 0.5) and positive ones half away from zero, so
            // halves go upward on both sides: -1.20 gives -1, -2.5 gives -2 and 2.5 gives 3.
            if (diffPlusOne < 0) {
                diffPlusOne = (int)Math.Floor(diffPlusOne + 0.5);
            }
            else {
                diffPlusOne = (int)Math.Round(diffPlusOne, MidpointRounding.AwayFromZero);
            }


            // index counts every row, including rows without a Position that are copied unchanged,
            // so a gap still takes one step on the grid.
            for (int index = 0; index < LaserInterferometerItems.Count; index++) {
                // 編集対象のデータ
                LaserInterferometerItem datas = new LaserInterferometerItem
                {
                    No = LaserInterferometerItems[index].No,
                    Position = LaserInterferometerItems[index].Position,
                    CorrectionQuantity = LaserInterferometerItems[index].CorrectionQuantity,
                    ReadAmpPosition = LaserInterferometerItems[index].ReadAmpPosition,
                    ReadCorrectionPulse = LaserInterferometerItems[index].ReadCorrectionPulse,
                    CalcActualPosition = LaserInterferometerItems[index].CalcActualPosition,
                    CalcAmpPosition = LaserInterferometerItems[index].CalcAmpPosition,
                    CalcCorrectionPulse = LaserInterferometerItems[index].CalcCorrectionPulse,
                    CalcCorrectionValue = LaserInterferometerItems[index].CalcCorrectionValue
                };

                if (datas.Position == null) {
                    dataList.Add(datas);
                    continue;
                }
                // 新Correction位置[Pulse]（Scale Position）
                datas.CalcAmpConvertPosition = amppos[0].AmpConvertPosition + (revStep * index) - diffPlusOne;
                // マッチングしてない場合は、反転
                if (!IsMatchDirection) {
                    // Each row's amplifier position is the first point plus index steps minus the
                    // rounded correction. E.g. first point 667, revStep 333 and diffPlusOne -1
                    // give 667 + 666 + 1 = 1334 for index 2; a mismatched tool direction then
                    // flips its sign.
                    datas.CalcAmpConvertPosition *= -1;
                }

                // 補正基点位置
                var scaleBasePosition = ScaleBasePosition * GearRatio;
                // ScaleBasePosition is scaled by the gear ratio and rounded the same way as
                // diffPlusOne, e.g. 101 with ratio 1.5 gives 151.5, rounded to 152.
                if (scaleBasePosition < 0) {
                    scaleBasePosition = (int)Math.Floor(scaleBasePosition + 0.5);
                }
                else {
                    scaleBasePosition = (int)Math.Round(scaleBasePosition, MidpointRounding.AwayFromZero);
                }

                // For Plus polarity the base position is added and the home offset subtracted, and
                // the other polarity reverses both signs. E.g. 1334 with base 152 and offset 200
                // becomes 1286 for Plus and 1382 otherwise; the result must then fit in an int or
                // the method returns 1.
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - HomeOffsetAxis;
                }
                else // val極性がマイナスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + HomeOffsetAxis;
                }

                // 整数オーバーフロー
                if (datas.CalcAmpConvertPosition > int.MaxValue || datas.CalcAmpConvertPosition < int.MinValue) {
                    // 1：アンプ点変換オーバーフロー
                    return 1;
                }

                // 補正量の換算[Pulse]（ボールねじピッチ単位）
                datas.CalcCorrectionConvertPulse = LaserInterferometerItems[index].CorrectionQuantity.Value / 1000d / BallScrewPitch * EncResolution;
                // val極性がマイナスの場合、反転
                if (PolarityAxis != PolarityTypes.Plus) {
                    // Correction quantities become pulses as quantity / 1000 / pitch × resolution,
                    // e.g. 5 with pitch 10 and resolution 10000 gives 5. Non-Plus polarity and a
                    // mismatched direction each flip the sign, so together they cancel.
                    datas.CalcCorrectionConvertPulse *= -1;
                }

                // マッチングしてない場合は、反転
                if (!IsMatchDirection) {
                    datas.CalcCorrectionConvertPulse *= -1;
                }

                // 繰り返し補正場合は、投影変換後のQの値も加算する
                if (isRepeatedCorrection) {
                    // A repeated correction adds the pulses already read from the amplifier for
                    // this row, so the new curve builds on the one in effect; a null
                    // ReadCorrectionPulse makes the sum null.
                    datas.CalcCorrectionConvertPulse += LaserInterferometerItems[index].ReadCorrectionPulse;
                }

                // 整数オーバーフロー
                if (datas.CalcCorrectionConvertPulse > int.MaxValue || datas.CalcCorrectionConvertPulse < int.MinValue) {
                    // 2：Q値換算オーバーフロー
                    return 2;
                }
                // The shown actual position and correction value undo the amplifier mapping. For
                // Plus it is (position + home offset) / gear ratio, e.g. (1286 + 200) / 2 = 743,
                // and pulses / ratio; otherwise both are negated, with the offset subtracted from
                // the position instead.
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合
                {

                    // 実座標位置
                    datas.CalcActualConvertPosition = (datas.CalcAmpConvertPosition + HomeOffsetAxis) / GearRatio;
                    // Q値
                    datas.CalcCorrectionConvertValue = datas.CalcCorrectionConvertPulse / GearRatio;
                }
                else    // マイナスの場合
                {
                    // 実座標位置
                    datas.CalcActualConvertPosition = -(datas.CalcAmpConvertPosition - HomeOffsetAxis) / GearRatio;
                    // 補正量
                    datas.CalcCorrectionConvertValue = -datas.CalcCorrectionConvertPulse / GearRatio;
                }
                dataList.Add(datas);
            }
            // データ格納置き換え
            LaserInterferometerItems = new ObservableCollection<LaserInterferometerItem>(dataList);

            // Assigning the property swaps in the new rows without a change notification;
            // ConversionCommandExec raises it after a successful return.
            return 0;
        }

        /// <summary>
        /// 回転型・フルクローズド投影
        /// </summary>
        private int ConvertRotaryFullClosed()
        {
            ObservableCollection<LaserInterferometerItem> dataList = new ObservableCollection<LaserInterferometerItem>();

            LaserInterferometerItem[] amppos = new LaserInterferometerItem[2];
            // Same procedure as ConvertRotarySemiClosed, but positions are scaled by the external
            // scale resolution as position × 1000000 / ExternalScaleResolution, e.g. 5 with the
            // default 100 gives 50000.
            amppos[0] = new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value * 1000000 / ExternalScaleResolution };
            amppos[1] = new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value * 1000000 / ExternalScaleResolution };

            if (PolarityAxis == PolarityTypes.Minus) {
                amppos[0].CalcAmpConvertPosition *= -1;
                amppos[1].CalcAmpConvertPosition *= -1;
            }

            // 偏差
            var revStep = (int)(amppos[1].AmpConvertPosition - amppos[0].AmpConvertPosition);  // 点間のパルス数の差
            var diff = (double)(revStep - (amppos[1].CalcAmpConvertPosition - amppos[0].CalcAmpConvertPosition));   // 偏差計算（10桁の概算式かつ表示桁下げてるの）
            double diffPlusOne = diff * (1 + Math.Abs((double)(amppos[0].CalcAmpConvertPosition) / revStep));

            if (diffPlusOne < 0) {
                diffPlusOne = (int)Math.Floor(diffPlusOne + 0.5);
            }
            else {
                diffPlusOne = (int)Math.Round(diffPlusOne, MidpointRounding.AwayFromZero);
            }


            for (int index = 0; index < LaserInterferometerItems.Count; index++) {
                // 編集対象のデータ
                LaserInterferometerItem datas = new LaserInterferometerItem
                {
                    No = LaserInterferometerItems[index].No,
                    Position = LaserInterferometerItems[index].Position,
                    CorrectionQuantity = LaserInterferometerItems[index].CorrectionQuantity,
                    ReadAmpPosition = LaserInterferometerItems[index].ReadAmpPosition,
                    ReadCorrectionPulse = LaserInterferometerItems[index].ReadCorrectionPulse,
                    CalcActualPosition = LaserInterferometerItems[index].CalcActualPosition,
                    CalcAmpPosition = LaserInterferometerItems[index].CalcAmpPosition,
                    CalcCorrectionPulse = LaserInterferometerItems[index].CalcCorrectionPulse,
                    CalcCorrectionValue = LaserInterferometerItems[index].CalcCorrectionValue
                };

                if (datas.Position == null) {
                    dataList.Add(datas);
                    continue;
                }

                // 新Correction位置[Pulse]（Scale Position）
                datas.CalcAmpConvertPosition = amppos[0].AmpConvertPosition + (revStep * index) - diffPlusOne; // アンプ上の対応する座標位置
                // マッチングしてない場合は、反転
                if (!IsMatchDirection) {
                    datas.CalcAmpConvertPosition *= -1;
                }

                // 補正基点位置
                var scaleBasePosition = ScaleBasePosition * GearRatio;
                if (scaleBasePosition < 0) {
                    scaleBasePosition = (int)Math.Floor(scaleBasePosition + 0.5);
                }
                else {
                    scaleBasePosition = (int)Math.Round(scaleBasePosition, MidpointRounding.AwayFromZero);
                }

                // Offsets, range checks and the back-conversion match ConvertRotarySemiClosed
                // exactly; only the scaling of the reference points and of the correction quantity
                // differs.
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - HomeOffsetAxis;
                }
                else // val極性がマイナスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + HomeOffsetAxis;
                }

                // 整数オーバーフロー
                if (datas.CalcAmpConvertPosition > int.MaxValue || datas.CalcAmpConvertPosition < int.MinValue) {
                    // 1：アンプ点変換オーバーフロー
                    return 1;
                }

                // 補正量の換算[Pulse]
                datas.CalcCorrectionConvertPulse = LaserInterferometerItems[index].CorrectionQuantity.Value * 1000d / ExternalScaleResolution;
                // val極性がマイナスの場合、反転
                if (PolarityAxis != PolarityTypes.Plus) {
                    // Correction quantities become pulses as quantity × 1000 /
                    // ExternalScaleResolution, e.g. 5 with 100 gives 50, with the same two sign
                    // flips as the semi-closed case.
                    datas.CalcCorrectionConvertPulse *= -1;
                }

                // マッチングしてない場合は、反転
                if (!IsMatchDirection) {
                    datas.CalcCorrectionConvertPulse *= -1;
                }

                // 繰り返し補正場合は、投影変換後のQの値も加算する
                if (isRepeatedCorrection) {
                    datas.CalcCorrectionConvertPulse += LaserInterferometerItems[index].ReadCorrectionPulse;
                }

                // 整数オーバーフロー
                if (datas.CalcCorrectionConvertPulse > int.MaxValue || datas.CalcCorrectionConvertPulse < int.MinValue) {
                    // 2：Q値換算オーバーフロー   
                    return 2;
                }
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合 
                {

                    // 実座標位置
                    datas.CalcActualConvertPosition = (datas.CalcAmpConvertPosition + HomeOffsetAxis) / GearRatio;
                    // Q値
                    datas.CalcCorrectionConvertValue = datas.CalcCorrectionConvertPulse / GearRatio;
                }
                else    // マイナスの場合
                {
                    // 実座標位置
                    datas.CalcActualConvertPosition = -(datas.CalcAmpConvertPosition - HomeOffsetAxis) /
                                                      GearRatio;
                    // 補正量
                    datas.CalcCorrectionConvertValue = -datas.CalcCorrectionConvertPulse / GearRatio;
                }
                dataList.Add(datas);
            }

            // Replaced only after every row passed; on return 1 or 2 the grid is untouched.
            LaserInterferometerItems = new ObservableCollection<LaserInterferometerItem>(dataList);

            return 0;
        }

        /// <summary>
        /// リニア型投影変換
        /// </summary>
        private int ConvertLinear()
        {
            ObservableCollection<LaserInterferometerItem> dataList = new ObservableCollection<LaserInterferometerItem>();

            // Linear axes scale by FeedbackScale as position × 1000000 / FeedbackScale, e.g. 5
            // with 50 gives 100000. A FeedbackScale below 1 is refused by
            // GetConvertPreventingCauses before this can run.
            LaserInterferometerItem[] amppos =
            {
                new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value * 1000000 / FeedbackScale },
                new LaserInterferometerItem { CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value * 1000000 / FeedbackScale }
            };

            if (PolarityAxis == PolarityTypes.Minus) {
                amppos[0].CalcAmpConvertPosition *= -1;
                amppos[1].CalcAmpConvertPosition *= -1;
            }

            // 偏差
            var revStep = (int)(amppos[1].AmpConvertPosition - amppos[0].AmpConvertPosition); // 点間のパルス数の差
            var diff = (double)(revStep - (amppos[1].CalcAmpConvertPosition - amppos[0].CalcAmpConvertPosition));   // 偏差計算（10桁の概算式かつ表示桁下げてるの）
            double diffPlusOne = diff * (1 + Math.Abs((double)(amppos[0].CalcAmpConvertPosition) / revStep));
            if (diffPlusOne < 0) {
                diffPlusOne = (int)Math.Floor(diffPlusOne + 0.5);
            }
            else {
                diffPlusOne = (int)Math.Round(diffPlusOne, MidpointRounding.AwayFromZero);
            }


            for (int index = 0; index < LaserInterferometerItems.Count; index++) {
                // 編集対象のデータ
                LaserInterferometerItem datas = new LaserInterferometerItem
                {
                    No = LaserInterferometerItems[index].No,
                    Position = LaserInterferometerItems[index].Position,
                    CorrectionQuantity = LaserInterferometerItems[index].CorrectionQuantity,
                    ReadAmpPosition = LaserInterferometerItems[index].ReadAmpPosition,
                    ReadCorrectionPulse = LaserInterferometerItems[index].ReadCorrectionPulse,
                    CalcActualPosition = LaserInterferometerItems[index].CalcActualPosition,
                    CalcAmpPosition = LaserInterferometerItems[index].CalcAmpPosition,
                    CalcCorrectionPulse = LaserInterferometerItems[index].CalcCorrectionPulse,
                    CalcCorrectionValue = LaserInterferometerItems[index].CalcCorrectionValue
                };

                if (datas.Position == null) {
                    dataList.Add(datas);
                    continue;
                }

                // 新Correction位置[Pulse]（Scale Position）
                datas.CalcAmpConvertPosition = amppos[0].AmpConvertPosition + (revStep * index) - diffPlusOne;
                // マッチングしてない場合は、反転
                if (!IsMatchDirection) {
                    datas.CalcAmpConvertPosition *= -1;
                }

                // 補正基点位置
                var scaleBasePosition = ScaleBasePosition * GearRatio;
                if (scaleBasePosition < 0) {
                    scaleBasePosition = (int)Math.Floor(scaleBasePosition + 0.5);
                }
                else {
                    scaleBasePosition = (int)Math.Round(scaleBasePosition, MidpointRounding.AwayFromZero);
                }

                // Offsets, range checks and the back-conversion again match the rotary converters.
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - HomeOffsetAxis;
                }
                else // val極性がマイナスの場合
                {
                    // 新Correction位置[Pulse]（Scale Position）
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition - scaleBasePosition;
                    datas.CalcAmpConvertPosition = datas.CalcAmpConvertPosition + HomeOffsetAxis;
                }


                // 整数オーバーフロー
                if (datas.CalcAmpConvertPosition > int.MaxValue || datas.CalcAmpConvertPosition < int.MinValue) {
                    // 1：アンプ点変換オーバーフロー
                    return 1;
                }

                // 補正量の換算[Pulse]
                datas.CalcCorrectionConvertPulse = LaserInterferometerItems[index].CorrectionQuantity.Value * 1000d / FeedbackScale;
                // val極性がマイナスの場合、反転
                if (PolarityAxis != PolarityTypes.Plus) {
                    // Correction quantities become pulses as quantity × 1000 / FeedbackScale, e.g.
                    // 5 with 50 gives 100, before the sign flips.
                    datas.CalcCorrectionConvertPulse *= -1;
                }
                // マッチングしてない場合は、反転

                if (!IsMatchDirection) {
                    datas.CalcCorrectionConvertPulse *= -1;
                }

                // 繰り返し補正場合は、投影変換後のQの値も加算する
                if (isRepeatedCorrection) {
                    datas.CalcCorrectionConvertPulse += LaserInterferometerItems[index].ReadCorrectionPulse;
                }

                // 整数オーバーフロー
                if (datas.CalcCorrectionConvertPulse > int.MaxValue || datas.CalcCorrectionConvertPulse < int.MinValue) {
                    // 2：Q値換算オーバーフロー  
                    return 2;
                }
                if (PolarityAxis == PolarityTypes.Plus)  // val極性がプラスの場合
                {

                    // 実座標位置
                    datas.CalcActualConvertPosition = (datas.CalcAmpConvertPosition + HomeOffsetAxis) / GearRatio;
                    // Q値
                    datas.CalcCorrectionConvertValue = datas.CalcCorrectionConvertPulse / GearRatio;
                }
                else    // マイナスの場合
                {
                    // 実座標位置
                    datas.CalcActualConvertPosition = -(datas.CalcAmpConvertPosition - HomeOffsetAxis) / GearRatio;
                    // 補正量
                    datas.CalcCorrectionConvertValue = -datas.CalcCorrectionConvertPulse / GearRatio;
                }
                dataList.Add(datas);
            }
            // データ格納置き換え
            LaserInterferometerItems = new ObservableCollection<LaserInterferometerItem>(dataList);

            // As in the rotary converters, the collection is replaced only on success.
            return 0;
        }
        #endregion

        #region 読込

        /// <summary>
        /// 読み込んだ補正カーブ座標系からアンプ位置座標系に変換
        /// </summary>
        private bool ConvertToAmpParameters(LaserInterferometerItem item, double gearRatioParam)
        {
            // Maps an actual position and a correction value back to amplifier position and
            // pulses, the reverse of the converters' last step. E.g. Plus, value 50, actual 743,
            // ratio 2 and offset 200 give 100 pulses and 743 × 2 - 200 = 1286. It needs both
            // converted values and HomeOffsetAxis to be set.
            if (PolarityAxis == PolarityTypes.Plus) {
                // アンプ位置への変換
                double convertParamPulse = item.CalcCorrectionConvertValue.Value * gearRatioParam;
                // Both results are range-checked before either is stored, so a false return leaves
                // item unchanged.
                if (convertParamPulse > int.MaxValue ||
                     convertParamPulse < int.MinValue) {
                    return false;
                }
                double ampConvertPosition = item.CalcActualConvertPosition.Value * gearRatioParam - HomeOffsetAxis.Value;
                if (ampConvertPosition > int.MaxValue ||
                    ampConvertPosition < int.MinValue) {
                    return false;
                }
                item.CalcCorrectionConvertPulse = convertParamPulse;
                item.CalcAmpConvertPosition = ampConvertPosition;
            }
            else {
                // アンプ位置への変換
                double convertPulse = -item.CalcCorrectionConvertValue.Value * gearRatioParam;

                if (convertPulse > int.MaxValue ||
                     convertPulse < int.MinValue) {
                    return false;
                }
                double ampConvertPosition = -(item.CalcActualConvertPosition.Value * gearRatioParam) + HomeOffsetAxis.Value;

                if (ampConvertPosition > int.MaxValue ||
                    ampConvertPosition < int.MinValue) {
                    return false;
                }

                item.CalcCorrectionConvertPulse = convertPulse;
                item.CalcAmpConvertPosition = ampConvertPosition;
            }
            return true;
        }

        /// <summary>
        /// 読込んだアンプ位置座標系から実座標位置、補正量、変換前Q値に変換
        /// </summary>
        private void ConvertToActualParameters(LaserInterferometerItem item, double gearRatioParam)
        {
            // Forward mapping for read data: pulses / ratio gives the correction value and
            // (position + offset) / ratio the actual position, both negated for non-Plus polarity.
            // E.g. Plus, position 1800, offset 200 and ratio 2 give 1000; null inputs give null
            // results through lifted arithmetic.
            if (PolarityAxis == PolarityTypes.Plus) {
                item.CalcCorrectionValue = item.CalcCorrectionPulse / gearRatioParam;
                item.CalcActualPosition =
                    (item.CalcAmpPosition + HomeOffsetAxis) / gearRatioParam;
            }
            else {
                item.CalcCorrectionValue = -item.CalcCorrectionPulse / gearRatioParam;
                item.CalcActualPosition =
                    -(item.CalcAmpPosition - HomeOffsetAxis) / gearRatioParam;
            }
        }

        /// <summary>
        /// 投影変換が開始できない原因を列挙する
        /// </summary>
        private IEnumerable<string> GetConvertPreventingCauses()
        {

            // 軸通信できない->原因の一つ
            if (!IsConnectedAxis) {
                // Yields causes lazily in a fixed order. Checks that need the amplifier's values
                // (gear ratio, feedback scale, polarity) run only while connected, so an offline
                // axis reports only the offline, load and read causes that apply.
                yield return Properties.Resources.MsgErrorOffline;
            }

            // アンプ通信確立した場合のみ
            if (IsConnectedAxis) {
                // ギア比異常->原因の一つ
                if (GearRatio < 0.001 || GearRatio > 8000) {
                    // Same 0.001 to 8000 window as GearRatioStr; the 0 that GetGearRatio returns
                    // for a zero denominator lands here.
                    yield return Properties.Resources.MsgErrorGearRatio;
                }
            }
            // Load未
            if (!isLoaded) {
                // Both a CSV load and an amplifier read are required, since the converters need
                // Position as well as the amplifier's polarity, offset and ratio.
                yield return Properties.Resources.MsgErrorLoadIncompleted;
            }
            // Read未
            if (!isRead) {
                yield return Properties.Resources.MsgErrorReadIncompleted;
            }
            // アンプ通信確立した場合のみ
            if (IsConnectedAxis) {
                // 直線型でフィードバックスケールが0->原因の一つ
                if (motorType == 1 ||
                    motorType == 2 ||
                    motorType == 3) {
                    // ConvertLinear divides by FeedbackScale; values below 1, zero included, are
                    // refused here.
                    if (FeedbackScale < 1) {
                        yield return Properties.Resources.MsgErrorFeedbackScale;
                    }
                }
                // val極性が両方->原因の一つ
                if (PolarityAxis == PolarityTypes.Both) {
                    // The converters treat any polarity other than Plus like Minus; Both is
                    // stopped here instead.
                    yield return Properties.Resources.MsgErrorPolarity;
                }
            }
        }

        #endregion

        #region 補正カーブが妥当かの判定

        /// <summary>
        /// 取り込んだ補正データの判別
        /// </summary>
        /// <returns>　//妥当な点数の補正カーブが出力されていて、補正が繰り返しならば　true</returns>
        private bool IsMatchCorrectionConditions()
        {

            // //誤入力値が含まれている if文内における大小比較やnullを indexOutOfRange をさせないようしている
            // xは行オブジェクト　返り値がnullのものが含まれていた時に。
            if (LaserInterferometerItems.FirstOrDefault(x => x.Position == null || x.ReadAmpPosition == null) != null) {
                // Every row must have both a measured position and an amplifier position;
                // otherwise repeated correction is not offered.
                return false;
            }


            // ここで実際に読み込んだcsvに入力されていた先頭2点を列挙する
            LaserInterferometerItem[] amppos = { new LaserInterferometerItem(), new LaserInterferometerItem() };

            // 入力されていた座標値を
            // 呼び出しているモーターの物理形状タイプと、制御モードに応じて計算する
            // 回転型かつセミクローズドなら
            if (motorType == 0 &&   // 回転型
                controlMode == 0) {  // セミクローズド
                // The first two reference points are computed with the same formula as the
                // matching converter; an unsupported motor type leaves them unset.
                amppos[0].CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value / BallScrewPitch * EncResolution;
                amppos[1].CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value / BallScrewPitch * EncResolution;
            }

            else if (motorType == 0 &&   // 回転型
                     controlMode == 6) {  // フルクローズド
                amppos[0].CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value * 1000000 / ExternalScaleResolution;
                amppos[1].CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value * 1000000 / ExternalScaleResolution;
            }
            // 直線型の場合
            else if (motorType == 1 ||  // リニア
                     motorType == 2 ||  // リニア
                     motorType == 3) {  // リニア
                amppos[0].CalcAmpConvertPosition = (double)LaserInterferometerItems[0].Position.Value * 1000000 / FeedbackScale;
                amppos[1].CalcAmpConvertPosition = (double)LaserInterferometerItems[1].Position.Value * 1000000 / FeedbackScale;
            }

            // val極性がマイナスの場合
            if (PolarityAxis == PolarityTypes.Minus) {
                // 符号を反転させる
                amppos[0].CalcAmpConvertPosition *= -1;
                amppos[1].CalcAmpConvertPosition *= -1;
            }

            // 括り出して偏差を計算したいからStepはintで決め打ち
            var revStep = (int)(amppos[1].AmpConvertPosition - amppos[0].AmpConvertPosition);
            // revStep and the rounded diffPlusOne repeat the converters' calculation, so the check
            // below predicts what a conversion would produce.
            var diff = (double)(revStep - (amppos[1].CalcAmpConvertPosition - amppos[0].CalcAmpConvertPosition));   //偏差計算（10桁の概算式かつ、表示桁下げてるの）
            var diffPlusOne = diff * (1 + Math.Abs((double)(amppos[0].CalcAmpConvertPosition) / revStep)); 

            if (diffPlusOne < 0) {
                diffPlusOne = (int)Math.Floor(diffPlusOne + 0.5);
            }
            else {
                diffPlusOne = (int)Math.Round(diffPlusOne, MidpointRounding.AwayFromZero);
            }
            int index = 0; // 配列添え字 最初か最後のデータを判定するか
            // 配列を逆にすると配列の最後判定も逆になるよ
            if (comm.Polarity == PolarityTypes.Plus) {
                // One end row is checked. With comm's Plus polarity it is the first row when
                // directions match and the last when not, and the other way round otherwise. This
                // reads comm.Polarity directly, while the rest of the method uses PolarityAxis.
                index = IsMatchDirection ? 0 : LaserInterferometerItems.Count - 1;
            }
            else {
                index = !IsMatchDirection ? 0 : LaserInterferometerItems.Count - 1;
            }

            var updateItem = new LaserInterferometerItem();

            // Predicts that row's converted amplifier position the converters' way, with direction
            // flip, base position and home offset included.
            var overFlowedAmpPosition = amppos[0].AmpConvertPosition + (revStep * index) - diffPlusOne;
            // マッチングしてない場合は、反転
            if (!IsMatchDirection) {
                overFlowedAmpPosition *= -1;
            }
            // 補正基点位置
            var scaleBasePosition = ScaleBasePosition * GearRatio;
            if (scaleBasePosition < 0) {
                scaleBasePosition = (int)Math.Floor(scaleBasePosition + 0.5);
            }
            else {
                scaleBasePosition = (int)Math.Round(scaleBasePosition, MidpointRounding.AwayFromZero);
            }

            // val極性がプラスの場合
            if (PolarityAxis == PolarityTypes.Plus) {   
                updateItem.CalcAmpConvertPosition = overFlowedAmpPosition + scaleBasePosition;
                updateItem.CalcAmpConvertPosition = updateItem.CalcAmpConvertPosition - HomeOffsetAxis;
            }
            else // val極性がマイナスの場合
            {
                updateItem.CalcAmpConvertPosition = overFlowedAmpPosition - scaleBasePosition;
                updateItem.CalcAmpConvertPosition = updateItem.CalcAmpConvertPosition + HomeOffsetAxis;
            }

            // Repeated correction needs the predicted position to equal the amplifier position
            // already read for that row. It also needs |revStep| to equal the Step of the curve
            // kept by SetGantryParameters, e.g. a predicted 1286 against a read 1286 with steps of
            // 333 on both sides gives true.
            if (updateItem.AmpConvertPosition != LaserInterferometerItems[index].AmpPosition) {
                return false;
            }

            // データ点数とデータ間隔は、算出したものが読み込んだ座標値と一致しているべき
            if (System.Math.Abs(revStep) != GantryParameters.Step) {
                return false;
            }

            return true;
        }

        #endregion

        #region 計測ツールと搭載方向逆のとき
        /// <summary>
        /// 計測ツールと搭載方向逆のとき逆に
        /// </summary>
        private void ReverseData()
        {
            // アンプから読込んだデータを逆順にする
            int readCount = LaserInterferometerItems.Count(x => x.ReadAmpPosition.HasValue);
            // Only the first readCount rows are treated as amplifier data, so the count assumes
            // that data fills the leading rows. Swapping i with readCount - 1 - i reverses them in
            // place, e.g. with 5 rows 0 swaps with 4 and 1 with 3 while row 2 stays. No, Position
            // and CorrectionQuantity are not swapped, so the measurements keep file order.
            for (int i = 0; i < readCount / 2; i++) {
                LaserInterferometerItem front = LaserInterferometerItems[i];
                LaserInterferometerItem back = LaserInterferometerItems[readCount - 1 - i];
                (front.ReadAmpPosition, back.ReadAmpPosition) = (back.ReadAmpPosition, front.ReadAmpPosition);
                (front.ReadCorrectionPulse, back.ReadCorrectionPulse) = (back.ReadCorrectionPulse, front.ReadCorrectionPulse);
                (front.CalcActualPosition, back.CalcActualPosition) = (back.CalcActualPosition, front.CalcActualPosition);
                (front.CalcAmpPosition, back.CalcAmpPosition) = (back.CalcAmpPosition, front.CalcAmpPosition);
                (front.CalcCorrectionPulse, back.CalcCorrectionPulse) = (back.CalcCorrectionPulse, front.CalcCorrectionPulse);
                (front.CalcCorrectionValue, back.CalcCorrectionValue) = (back.CalcCorrectionValue, front.CalcCorrectionValue);
            }

            // 投影変換後のデータを逆順にする
            int convertCount = LaserInterferometerItems.Count(x => x.AmpConvertPosition.HasValue);
            // Converted columns are reversed separately, over the rows that have an
            // AmpConvertPosition, since they may cover a different number of rows than the read
            // data.
            for (int i = 0; i < convertCount / 2; i++) {
                LaserInterferometerItem front = LaserInterferometerItems[i];
                LaserInterferometerItem back = LaserInterferometerItems[convertCount - 1 - i];
                (front.CalcActualConvertPosition, back.CalcActualConvertPosition) = (back.CalcActualConvertPosition, front.CalcActualConvertPosition);
                (front.CalcAmpConvertPosition, back.CalcAmpConvertPosition) = (back.CalcAmpConvertPosition, front.CalcAmpConvertPosition);
                (front.CalcCorrectionConvertPulse, back.CalcCorrectionConvertPulse) = (back.CalcCorrectionConvertPulse, front.CalcCorrectionConvertPulse);
                (front.CalcCorrectionConvertValue, back.CalcCorrectionConvertValue) = (back.CalcCorrectionConvertValue, front.CalcCorrectionConvertValue);
            }

            // The rows changed in place, so the collection itself is announced again for the grid
            // to refresh.
            OnPropertyChanged(() => LaserInterferometerItems);
        }
        #endregion

        #region ギア比の取得
        /// <summary>
        /// ギア比を求める
        /// </summary>
        private double GetGearRatio()
        {
            // Reads three numerator and denominator pairs through comm.GetObject; the ratio is the
            // first pair times the second divided by the third.
            comm.GetObject(34, 55, out int pgNum);
            comm.GetObject(34, 56, out int pgDen);
            comm.GetObject(34, 61, out int plNum);
            comm.GetObject(34, 62, out int plDen);
            comm.GetObject(34, 64, out int mlNum);
            comm.GetObject(34, 65, out int mlDen);
            // A zero denominator returns 0, which GearRatioStr shows as TooLittle and
            // GetConvertPreventingCauses rejects.
            if (pgDen == 0 || plDen == 0 || mlDen == 0) {
                return 0;
            }
            // Each value is read as unsigned before the division in double, e.g. 2/1 × 3/2 ÷ 1/1
            // gives 3; in the default unchecked context a negative int becomes a large unsigned
            // value.
            return ((uint)pgNum / (double)(uint)pgDen) *
                   (uint)plNum / (uint)plDen /
                   (((uint)mlNum) / (double)(uint)mlDen);
        }
        #endregion

    }
}
