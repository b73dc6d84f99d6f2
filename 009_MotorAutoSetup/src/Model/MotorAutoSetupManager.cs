/*
 * A single shared manager drives a motor setup window from start to close. It holds the servo
 * amplifier model, the loaded analysis files and the result columns. It turns save,
 * parameter-write and EEPROM-write commands into file dialogs, message dialogs and modal dialogs.
 * `RefreshGraph`, `ChangeColorGraph` and `UpdeteTuningResultGraph` turn column check changes into
 * parameterless graph events. Before raising those events they set `selectGridNum`, and handlers
 * read it back through `GetColumnWaveData` to find the wave to draw. `Start` shows the window
 * modally, `MotorAutoSetupWindow_Closing` may veto the close, and `MotorAutoSetupWindow_Closed`
 * resets every field so the next `Start` begins from a clean state.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq.Expressions;
using System.Windows;
using System.Windows.Forms.Integration;
using SolveRex;
using MotorAutoSetup.Model;
using MotorAutoSetup.View;
using MotorAutoSetup.View.Dialogs;
using MotorAutoSetup.ViewModel;
using MotorAutoSetup.ViewModel.Dialogs;
using OxyPlot;
using System.Linq;
using MotorAutoSetup.ViewModel.Pages;
using System.Windows.Controls;
using MotorAutoSetup.Properties;


namespace MotorAutoSetup.Model
{
    /// <summary>
    /// MotorAutoSetupのマネージャ
    /// </summary>
    public class MotorAutoSetupManager
    {
        #region インスタンス宣言
        /// <summary>
        /// インスタンス
        /// </summary>
        public static MotorAutoSetupManager Instance { get; } = new MotorAutoSetupManager();
        #endregion インスタンス宣言
        #region イベント宣言
        /// <summary>
        /// 受信データ_変更　イベント
        /// </summary>
        public delegate void ReceiveChangeGraphDataEvent();

        /// <summary>
        /// 受信データ_追加　イベント
        /// </summary>
        public delegate void ReceiveAddGraphDataEvent();

        /// <summary>
        /// 受信データ_削除　イベント
        /// </summary>
        public delegate void ReceiveDeleteGraphDataEvent();
        /// <summary>
        /// 受信データ_更新　イベント
        /// </summary>
        public delegate void UpdateGraphDataEvent();
        #endregion
        #region イベント処理定義
        /// <summary>
        /// 受信データ_変更　イベントハンドラー
        /// </summary>
        public event ReceiveChangeGraphDataEvent ReceiveChangeGraphDataEventHandler;

        /// <summary>
        /// 受信データ_追加　イベントハンドラー
        /// </summary>
        public event ReceiveAddGraphDataEvent ReceiveAddGraphDataEventHandler;

        /// <summary>
        /// 受信データ_削除　イベントハンドラー
        /// </summary>
        public event ReceiveDeleteGraphDataEvent ReceiveDeleteGraphDataEventHandler;

        /// <summary>
        /// 受信データ_Y軸カラー変更　イベントハンドラー
        /// </summary>
        public event ReceiveDeleteGraphDataEvent YaxisColorChangeDataEventHandler;

        /// <summary>
        /// 受信データ_ライン色変更　イベントハンドラー
        /// </summary>
        public event ReceiveDeleteGraphDataEvent LineColorChangeDataEventHandler;

        /// <summary>
        /// 受信データ_グラフ更新　イベントハンドラー
        /// </summary>
        public event UpdateGraphDataEvent UpdateGraphDataEventHandler;
        #endregion イベント処理定義
        #region デリゲート定義
        /// <summary>
        /// sender   :解析データを格納ための更新カラムデータ
        /// e        :イベント情報＋処理状態
        /// グラフの更新を行う
        ///  parm   : 解析データを格納ための更新カラムデータ
        /// </summary>
        public System.EventHandler UpdateColumnDataEvent { get; set; } 
        /// <summary>
        /// 差分識別フラグ：モータ種類の識別フラグ
        /// </summary>
        public Func<string, bool> CheckDiffSeriesFunc { get; set; }
        #endregion デリゲート定義
        #region プロパティ
        /// <summary>
        /// 必要なパラメータのリスト
        /// </summary>
        private List<Tuple<int, int>> requiredParameterList;
        /// <summary>
        /// 選択解析データindex
        /// </summary>
        public int SelectWaveDataIndex { get; set; } = 0;
        /// <summary>
        /// パラメータセットプロパティ
        /// </summary>
        public ServoAmp ServoAmp { get; set; } = new ServoAmp();
        /// <summary>
        /// Analysis files known to the session; the `IsDecimal` setter refreshes each one's
        /// parameter display, and the list is replaced with an empty one when the window closes.
        /// </summary>
        public List<MASFileData> MASFileList { get; set; } = new List<MASFileData>();
        /// <summary>
        /// Result grid columns, each wrapping one analysis file; the graph methods scan this list
        /// for `IsSelected` and match wave indexes against `selectGridNum`.
        /// </summary>
        public List<TuningResultColumnData> ColumnDataSourceList { get; set; } = new List<TuningResultColumnData>();
        /// <summary>
        /// 次に割り当てる波形データIndex
        /// </summary>
        private int waveIndex = 1;
        /// <summary>
        /// 選択解析データindex
        /// </summary>
        private int selectGridNum = 0;
        /// <summary>
        /// 選択した解析データの数
        /// </summary>
        private int nowCheckNum = 0;
        /// <summary>
        /// 旧解析データをして数
        /// </summary>
        private int oldCheckNum = 0;
        /// <summary>
        /// ウィンドウ状態
        /// </summary>
        public bool IsWindowVisible { get { return motorAutoSetupWindowObject != null; } }
        /// <summary>
        /// ウィンドウアクティブ状態
        /// </summary>
        public bool IsWindowActive { get { return motorAutoSetupWindow.IsActive; } }
        /// <summary>
        /// クローズフラグ
        /// </summary>
        private bool isCloseWindow = false;

        /// <summary>
        /// Callbacks the host can assign to show a splash dialog with a text argument and to close
        /// it again; both stay null until assigned.
        /// </summary>
        public Action<string> MainWindowShowSplashDialog { get; set; }
        public Action MainWindowCloseSplashDialog { get; set; }
        /// <summary>
        /// 取扱うデータの中で最大磁極ピッチ
        /// </summary>
        private long supportInputMagneticPolePitch;
        /// <summary>
        /// 取扱うデータの中で最大磁極ピッチ
        /// </summary>
        public long SupportInputMagneticPolePitch { get { return supportInputMagneticPolePitch; } set { supportInputMagneticPolePitch = value; } }

        /// <summary>
        /// 編集列ダイアログプロパティ
        /// </summary>
        public EditMASDataColumnDialog EditMASDataColumnDialog { get { return this.editMASDataColumnDialog; } set { this.editMASDataColumnDialog = value; } }
        /// <summary>
        /// 入力デバイス：整数表示フラグ
        /// </summary>
        public bool IsDecimalVisible { get; set; } = true;
        /// <summary>
        /// 整数表示フラグ
        /// </summary>
        private bool isdecimal;
        /// <summary>
        /// 整数表示フラグ
        /// </summary>
        public bool IsDecimal
        {
            // Returns only the stored flag; the display refresh happens in the setter.
            get
            {
                return this.isdecimal;
            }
            set
            {
                // The flag is stored before any refresh so that the new mode is already in place
                // when the refresh calls run.
                this.isdecimal = value;
                // The live amplifier's parameters are refreshed first, then every loaded analysis
                // file's parameters, so all displayed values switch mode together.
                this.ServoAmp.Parameters.UpdateParameterDecimalDisplay();
                foreach(var data in this.MASFileList)
                {
                    data.Parameters.UpdateParameterDecimalDisplay();
                }
                return;
            }
        }
        #endregion プロパティ
        #region フィールド
        /// <summary>
        /// MotorAutoSetup作業用ウィンドウ
        /// </summary>
        /// <remarks>The windows are held as object, so the manager loads where WPF is missing.</remarks>
        private object motorAutoSetupWindowObject;
        /// <summary>
        /// Typed view over the object field: a null field reads as null, and a set stores the
        /// reference into the object field.
        /// </summary>
        private MotorAutoSetupWindow motorAutoSetupWindow { get => (MotorAutoSetupWindow)motorAutoSetupWindowObject; set => motorAutoSetupWindowObject = value; }

        /// <summary>
        /// 解析データコピーダイアログ
        /// </summary>
        private object copyMASDataDialogObject;
        /// <summary>
        /// Same typed-view pattern as the window property; `CloseCopyMASDataDialog` checks this for
        /// null before closing.
        /// </summary>
        private CopyMASDataDialog copyMASDataDialog { get => (CopyMASDataDialog)copyMASDataDialogObject; set => copyMASDataDialogObject = value; }

        /// <summary>
        /// 編集列ダイアログ
        /// </summary>
        private object editMASDataColumnDialogObject;
        /// <summary>
        /// Typed view backing the public `EditMASDataColumnDialog` property, so a dialog assigned
        /// from outside is the one `CloseEditMASDataColumnDialog` closes.
        /// </summary>
        private EditMASDataColumnDialog editMASDataColumnDialog { get => (EditMASDataColumnDialog)editMASDataColumnDialogObject; set => editMASDataColumnDialogObject = value; }
        /// <summary>
        /// Parameter write dialog, created fresh by each `WriteCommandExec` and closed by
        /// `CloseParameterWriteDialog`.
        /// </summary>
        private object parameterWriteDialogObject;
        private ParameterWriteDialog parameterWriteDialog { get => (ParameterWriteDialog)parameterWriteDialogObject; set => parameterWriteDialogObject = value; }
        /// <summary>
        /// EEPROM write dialog, created fresh by each `WriteEEPROMCommandExec` and closed by
        /// `CloseWriteEepromDialog`.
        /// </summary>
        private object writeEepromDialogObject;
        private WriteEepromDialog writeEepromDialog { get => (WriteEepromDialog)writeEepromDialogObject; set => writeEepromDialogObject = value; }
        #endregion フィールド
        /// <summary>
        /// インスタンス
        /// </summary>
        private MotorAutoSetupManager()
        {
        }

        /// <summary>
        /// Returns the wave graphics of the first column whose wave index equals `selectGridNum`,
        /// or null if none match; graph event handlers call this to learn which wave the raised
        /// event refers to.
        /// </summary>
        public WaveGraphics GetColumnWaveData()
        {
            foreach(var column in ColumnDataSourceList)
            {
                // A match uses the index alone, not selection; for example, after `RefreshGraph`
                // gives an unsaved column index 3, `selectGridNum` is 3 and this returns that
                // column's waves.
                if (column.MASFileData.WaveGraphics.Index == selectGridNum)
                {
                    return column.MASFileData.WaveGraphics;
                }
            }
            return null;
        }

        /// <summary>
        /// Gives the real and command colors of the first selected column, in that order, for the Y
        /// axes; returns null when no column is selected.
        /// </summary>
        public OxyColor[] GetYAxisColor()
        {
            OxyColor[] list = new OxyColor[2];
            foreach (var column in ColumnDataSourceList)
            {
                //表示フラグがtrueなら下記を実行する
                if (column.IsSelected)
                {
                    list = new OxyColor[] { column.MASFileData.WaveGraphics.RealColor, column.MASFileData.WaveGraphics.CommandColor };
                    
                    return list;
                }
            }
            return null;
        }
        /// <summary>
        /// MotorAutoSetupファイル保存実行
        /// </summary>
        public void SaveCommandExec()
        {
            // One timestamp feeds both the default file name and the stored time stamp, so the two
            // always agree.
            DateTime now = DateTime.Now;
            MASFileData MASLossFreeData = new MASFileData();
            // The default name is the time down to milliseconds as 17 digits, giving each save a
            // distinct name.
            MASLossFreeData.FileName = now.ToString("yyyyMMddHHmmssfff");
            MASLossFreeData.AmpData = this.ServoAmp.AmpData;
            MASLossFreeData.TimeStamp = now;
            MASLossFreeData.Parameters = this.ServoAmp.Parameters;
            MASLossFreeData.WaveGraphics = this.ServoAmp.WaveGraphics;
            // Three linear setup parameter sets are appended in a fixed order: step 2, CoCu
            // response, then step 3.
            MASLossFreeData.LinearAutoSetupParameter.Add(this.ServoAmp.LinearAutoSetupParameterStep2);
            MASLossFreeData.LinearAutoSetupParameter.Add(this.ServoAmp.LinearAutoSetupParameterCoCuRsp);
            MASLossFreeData.LinearAutoSetupParameter.Add(this.ServoAmp.LinearAutoSetupParameterStep3);
            using (var sfd = new System.Windows.Forms.SaveFileDialog())
            {
                sfd.Filter = "MotorAutoSetup Data File(*.lms)|*.*";
                sfd.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "/Lorvolin Industry/MotorAutoSetup";
                sfd.FileName = MASLossFreeData.FileName + ".lms";
                // No overwrite prompt appears; choosing an existing name goes straight to the save
                // call.
                sfd.OverwritePrompt = false;
                if (sfd.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    // The view model is needed to perform the save, so without one the method
                    // returns after the dialog with nothing written.
                    MotorAutoSetupWindowVm viewModel = (MotorAutoSetupWindowVm)this.motorAutoSetupWindow.DataContext;
                    if (viewModel == null)
                    {
                        return;
                    }
                    try
                    {
                        // The stored name takes the name the user chose, without its extension, so
                        // it can differ from the timestamp default.
                        MASLossFreeData.FileName = Path.GetFileNameWithoutExtension(sfd.FileName);
                        viewModel.SetSaveFileData(Path.GetDirectoryName(sfd.FileName), MASLossFreeData);
                    }
                    catch (NotSupportedException)
                    {
                        // A `NotSupportedException` from the path handling or the save is reported
                        // as a path-too-long message, and nothing else is done.
                        viewModel?.ShowMessageDialog(Properties.Resources.MsgErrorFileSaveForPathTooLong, MessageDialog.MessageTypes.OK);
                    }
                }
            }
        }

        /// <summary>
        /// MotorAutoSetupパラメータ書き込み実行
        /// </summary>
        public void WriteCommandExec()
        {
            // Motor kind (9,0), thrust direction (9,2) and parameter (9,0x1E) are read from the
            // pending display values, not from the values set in the amplifier.
            ParametersConfig motorKind = this.ServoAmp.Parameters.GetParameter(0x0009, 0x00);
            ParametersConfig thrustDirection = this.ServoAmp.Parameters.GetParameter(0x0009, 0x02);
            ParametersConfig acDisabledFunction = this.ServoAmp.Parameters.GetParameter(0x0009, 0x1E);

            MotorAutoSetupWindowVm viewModel = this.motorAutoSetupWindow.DataContext as MotorAutoSetupWindowVm;
            // Writing is refused when motor kind is 1 while both of the other two values are
            // nonzero; if either is 0, the write goes ahead.
            if (motorKind.DisplayValue == 1 && thrustDirection.DisplayValue != 0 && acDisabledFunction.DisplayValue != 0)
            {
                viewModel?.ShowMessageDialog(Properties.Resources.MsgErrorPr9_02AndPr9_30NotZero,MessageDialog.MessageTypes.OK);
                return;
            }

            if (this.ServoAmp.IsOverThrustLimit)
            {
                string msg = Properties.Resources.MsgOverThrustLimit;
                // Motor kind 2 fills the `%LIMIT%` placeholder with the torque label; every other
                // kind gets the thrust label.
                if (motorKind.DisplayValue != 2)
                {
                    msg = msg.Replace("%LIMIT%", Properties.Resources.MsgThrustLimit);
                }
                else
                {
                    msg = msg.Replace("%LIMIT%", Properties.Resources.MsgTorqueLimit);
                }
                viewModel?.ShowMessageDialog(msg, MessageDialog.MessageTypes.OK);
                return;
            }

            // A new dialog is built each time, and it opens modally only when its DataContext is a
            // `ParameterWriteDialogVm`.
            this.parameterWriteDialog = new View.Dialogs.ParameterWriteDialog();
            if (this.parameterWriteDialog.DataContext as ParameterWriteDialogVm != null)
            {
                this.parameterWriteDialog.ShowDialog();
            }
        }

        /// <summary>
        /// MotorAutoSetup EEPROM書き込み実行
        /// </summary>
        public void WriteEEPROMCommandExec()
        {
            // Like the parameter write path, the EEPROM dialog opens only when its DataContext is
            // the expected view model.
            this.writeEepromDialog = new View.Dialogs.WriteEepromDialog();
            if (this.writeEepromDialog.DataContext as WriteEepromDialogVm != null)
            {
                this.writeEepromDialog.ShowDialog();
            }
        }


        /// <summary>
        /// モータ式識別結果チェック
        /// </summary>
        /// <param name="defPararList"></param>
        /// <returns></returns>
        public bool AreAllCombinationsPresent(List<Tuple<int, int>> defPararList)
        {
            // 必要な判別項目の定義
            requiredParameterList = new List<Tuple<int, int>>
            {
                Tuple.Create(0x000, 0x0d), // 電力定格[W]
                Tuple.Create(0x003, 0x17), // 出力方向
                Tuple.Create(0x003, 0x1a), // センサ仕様
                Tuple.Create(0x006, 0x0f), // Pr6.15 エンコーダ分解能(切替前)
                Tuple.Create(0x009, 0x00), // 形式式区分
                Tuple.Create(0x009, 0x01), // 磁極ピッチ
                Tuple.Create(0x009, 0x02), // 推力方向
                Tuple.Create(0x009, 0x03), // ストローク
                Tuple.Create(0x009, 0x04), // CoCu
                Tuple.Create(0x009, 0x05), // 質量
                Tuple.Create(0x009, 0x06), // 最大電流
                Tuple.Create(0x009, 0x07), // Φf
                Tuple.Create(0x009, 0x08), // Rs
                Tuple.Create(0x009, 0x09), // Ls
                Tuple.Create(0x009, 0x0a), // 慣性モーメント
                Tuple.Create(0x009, 0x0b), // 最大回転速度
                Tuple.Create(0x009, 0x0c), // Kt
                Tuple.Create(0x009, 0x0d), // 推力
                Tuple.Create(0x009, 0x0e), // トルク
                Tuple.Create(0x009, 0x14), // 最大推力
                Tuple.Create(0x009, 0x15), // 最大トルク
                Tuple.Create(0x009, 0x1E), // 可動部質量
                Tuple.Create(0x009, 0x30), // ステップ当たり入力パルス数
                Tuple.Create(0x009, 0x31), // 質量ゲインCo
                Tuple.Create(0x010, 0x03)  // ループ積
            };

            // すべてのパラメータが存在すれば判定処理
            foreach (var tuple in requiredParameterList)
            {
                // `Tuple` compares by value, so a newly created pair in the input list matches the
                // same numbers here. The first missing pair returns false, and an empty input list
                // always fails.
                if (!defPararList.Contains(tuple))
                {
                    return false;
                }
            }
            // Extra pairs in the input do not matter; only the 25 listed pairs must be present.
            return true;
        }

        /// <summary>
        /// MotorAutoSetup開始
        /// </summary>
        /// <returns>true-正常終了、false-異常終了</returns>
        public bool Start(bool visible = true)
        {
            // The `visible` argument only sets `IsDecimalVisible` and does not hide the window.
            this.IsDecimalVisible = visible;

            // ウィンドウ生成
            motorAutoSetupWindow = new MotorAutoSetupWindow();

            // イベント処理追加
            motorAutoSetupWindow.Closing += MotorAutoSetupWindow_Closing;
            // `Closed` clears state only after `Closing` has allowed the close to proceed.
            motorAutoSetupWindow.Closed += MotorAutoSetupWindow_Closed;

            // Host Interopを有効化
            ElementHost.EnableModelessKeyboardInterop(motorAutoSetupWindow);

            // オーナー設定
            motorAutoSetupWindow.Owner = Application.Current.MainWindow;
            // Motor type event handling is set up here and removed in
            // `MotorAutoSetupWindow_Closed`, so each session has its own handlers.
            this.ServoAmp.SetMotorTypeEvent();
            //画面ロードイベントを追加
            motorAutoSetupWindow.Loaded += (object s, RoutedEventArgs e) =>
            {
                // Once the window has loaded, the user is asked to save the current parameters
                // before any work starts; only Yes saves.
                MotorAutoSetupWindowVm viewModel = (MotorAutoSetupWindowVm)motorAutoSetupWindow.DataContext;
                if (viewModel?.ShowMessageDialog(Properties.Resources.MsgCheckSaveParameter, MessageDialog.MessageTypes.YesNo) == MessageBoxResult.Yes)
                {
                    this.SaveCommandExec();
                }
                return;
            };

            // ウィンドウ表示
            motorAutoSetupWindow.ShowDialog();

            // `ShowDialog` blocks until the window has closed, so the method returns true only
            // after the session ends.
            return true;
        }

        /// <summary>
        /// MotorAutoSetupアクティベート
        /// </summary>
        public void Activate()
        {
            // Like `Hide`, this needs an open window; after `MotorAutoSetupWindow_Closed` the
            // field is null.
            motorAutoSetupWindow.Activate();
        }

        /// <summary>
        /// 閉じる
        /// </summary>
        public void Close()
        {
            // While the window is already closing, the flag is true, so a call from outside does
            // not start a second close.
            if (!this.isCloseWindow)
            {
                motorAutoSetupWindow.Close();
            }
        }

        /// <summary>
        /// 隠す
        /// </summary>
        public void Hide()
        {
            motorAutoSetupWindow.Hide();
        }

        /// <summary>
        /// Runs when the connection resumes. It closes open dialogs on the UI thread and, if any
        /// parameter's display value differs from its setting value, asks whether to discard the
        /// unsent values.
        /// </summary>
        public void ConnectResume()
        {
            // `Dispatcher.Invoke` runs synchronously on the UI thread, so every dialog is closed
            // before the parameter check below.
            Application.Current.Dispatcher.Invoke(() =>
            {
                this.CloseDialog();
            });
            // When every display value already equals its setting value, there is nothing to ask
            // about.
            if (this.ServoAmp.Parameters.GetAllParameter().All(p => p.DisplayValue == p.SettingValue))
            {
                return;
            }
            // If no view model is present, the result becomes null; only an explicit Yes changes
            // anything.
            MessageBoxResult? messageResult = MessageBoxResult.No;
            Application.Current.Dispatcher.Invoke(() =>
            {
                MotorAutoSetupWindowVm viewModel = this.motorAutoSetupWindow.DataContext as MotorAutoSetupWindowVm;
                messageResult = viewModel?.ShowMessageDialog(Properties.Resources.MsgIsUnsendParaUpdateParameter, MessageDialog.MessageTypes.YesNo);
            });
            if (messageResult == MessageBoxResult.Yes)
            {
                var motorKind = this.ServoAmp.Parameters.GetParameter(0x009, 0x00);
                // When motor kind itself changed, the linear setup parameters are reinitialised
                // before the display values are overwritten.
                if(motorKind.DisplayValue != motorKind.SettingValue)
                {
                    this.ServoAmp.InitLinearAutoSetupParameter();
                }
                // The amplifier's setting values overwrite the pending display values, which drops
                // the unsent edits.
                this.ServoAmp.Parameters.CopySettingToDisplayValue();
            }
        }

        /// <summary>
        /// オーバーレイ表示
        /// </summary>
        /// <param name="isOverlay"></param>
        /// <param name="text"></param>
        public void ShowOverlay(bool isOverlay, string text)
        {
            // The overlay is shown through the view model; without one the call does nothing.
            MotorAutoSetupWindowVm viewModel = (MotorAutoSetupWindowVm)this.motorAutoSetupWindow.DataContext;
            if (viewModel == null)
            {
                return;
            }
            viewModel.SetOverlay(isOverlay, text);
        }

        /// <summary>
        /// ステップ当たり入力パルス数Max値 (Pr9.30) の計算処理
        /// Pr9.30(Max) = Pr9.1(Max) / 1000 × Pr9.30(2の場合) / 1000 / 1000
        /// </summary>
        /// <returns></returns>
        public long CalcSupportInputMagneticPolePitchMaxValue()
        {
            // Result is the product of the maxima of (9,1) and (9,0x1E) divided by 1,000,000. For
            // example, maxima of 60000 and 20000 give 1,200,000,000 / 1,000,000 = 1200.
            long max;
            ParametersConfig pitch = this.ServoAmp.Parameters.GetParameter(0x009, 0x01); //磁極ピッチ
            ParametersConfig pulse = this.ServoAmp.Parameters.GetParameter(0x009, 0x1E); //ステップ当たり入力パルス数
            if (this.IsDecimal)
            {
                // In decimal mode, each maximum is first divided by its increment and cast to
                // long, which truncates the fraction, so the product is in raw step counts.
                max = ((long)(pitch.Max / pitch.IncreaseValue) * (long)(pulse.Max / pulse.IncreaseValue)) / 1000 / 1000;
            }
            else
            {
                max = (pitch.Max * pulse.Max) / 1000 / 1000;
            }
            return max;
        }

        /// <summary>
        /// 支持可能最小値 (Pr6.15の56%以上の最小値)
        /// </summary>
        /// <returns></returns>
        public long CalcSupportInputPulsePerMagneticPole()
        {
            //支持可能最小値 (Pr6.15の56%以上の最小値)
            ParametersConfig MagneticPole = this.ServoAmp.Parameters.GetParameter(0x009, 0x01); //磁極ピッチ

            // The local copy has the same name as the property and holds the value read from it.
            long SupportInputMagneticPolePitch = this.SupportInputMagneticPolePitch;

            long ret;
            // 除数と被除数が入力されていない場合には0とする
            if (MagneticPole == null)
            {
                // A missing parameter or a zero on either side gives 0 instead of dividing by
                // zero.
                ret = 0;
            }
            else if (MagneticPole.DisplayValue == 0 || SupportInputMagneticPolePitch == 0)
            {
                ret = 0;
            }
            else
            {
                // Computed in double, then truncated to long. For example, a supported pitch of
                // 30000 over a displayed pitch of 60000 gives 0.5 × 1,000,000 = 500000.
                ret = (long)((double)SupportInputMagneticPolePitch / (double)MagneticPole.DisplayValue * 1000d * 1000d);
            }
            return ret;
        }

        /// <summary>
        /// ステップ当たり入力パルス数Max値 (Pr9.30)を超えているか
        /// Pr9.30(Max) = Pr9.1(Max) / 1000 × Pr9.30(2の場合) / 1000 / 1000
        /// </summary>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool IsOverSupportInputPulsePerMagneticPole(long value)
        {
            // The limit is the maximum of parameter (9,0x1E).
            ParametersConfig InputMagneticPolePitch = this.ServoAmp.Parameters.GetParameter(0x009, 0x1E); //ステップ当たり入力パルス数
            // Only a value strictly above the maximum counts as over; a value equal to it passes.
            if (value > InputMagneticPolePitch.Max)
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// グラフの色選択処理
        /// </summary>
        /// <param name="index"></param>
        public void ChangeColorGraph(int index)
        {
            // -1 stands for no row selected and is ignored, which leaves `selectGridNum`
            // unchanged.
            if (index == -1)
            {
                return;
            }

            // The handlers raised next use `GetColumnWaveData` to read the line index from this
            // field.
            selectGridNum = index;
            // Line colors change for every row, but the Y-axis color event fires once, and only if
            // some column is selected.
            LineColorChangeDataEventHandler?.Invoke();
            foreach (var column in ColumnDataSourceList)
            {
                //表示フラグがtrueなら下記を実行する
                if (column.IsSelected)
                {
                    YaxisColorChangeDataEventHandler?.Invoke();
                    break;
                }
            }
        }

        /// <summary>
        /// 画面表示更新
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        public void RefreshGraph(object sender, EventArgs e)
        {
            // The sender must be a `TuningResultColumnData`; any other sender makes this cast
            // throw.
            TuningResultColumnData pColumnData = (TuningResultColumnData)sender; 
            
            // Y-axis colors are refreshed before the selection count changes, and only when some
            // column is already selected.
            foreach (var column in ColumnDataSourceList)
            {
                //表示フラグがtrueなら下記を実行する
                if (column.IsSelected)
                {
                    YaxisColorChangeDataEventHandler?.Invoke();
                    break;
                }
            }
            //非保存時indexが-1
            if (pColumnData.MASFileData.WaveGraphics.Index == -1)
            {
                // An unsaved wave has index -1 and gets the next free index, starting at 1, so
                // each new wave has its own index until `MotorAutoSetupWindow_Closed` resets the
                // counter.
                pColumnData.MASFileData.WaveGraphics.Index = waveIndex;
                waveIndex++;
            }

            // Both the private and the public selected index point at this column, so the events
            // below and `GetColumnWaveData` act on it.
            selectGridNum = pColumnData.MASFileData.WaveGraphics.Index;
            SelectWaveDataIndex = pColumnData.MASFileData.WaveGraphics.Index;
            if (pColumnData.IsSelected)
            {
                // `nowCheckNum` counts checked columns. Going from 0 to 1 raises change, which
                // replaces the graph; each later check raises add. For example, three checks raise
                // change, add, add.
                nowCheckNum++;              
                if (oldCheckNum == 0 && nowCheckNum == 1)
                {
                    ReceiveChangeGraphDataEventHandler?.Invoke();
                    LineColorChangeDataEventHandler?.Invoke();
                }
                else
                {
                    ReceiveAddGraphDataEventHandler?.Invoke();
                    LineColorChangeDataEventHandler?.Invoke();
                }
            }
            else
            {
                // Unchecking lowers the count and raises delete for the selected index; no line
                // color event is needed.
                nowCheckNum--;
                ReceiveDeleteGraphDataEventHandler?.Invoke();
            }

            // The count is saved so the next call can tell whether this is the first column
            // checked after none.
            oldCheckNum = nowCheckNum;
        }

        /// <summary>
        /// 一覧グラフ更新
        /// </summary>
        public void UpdeteTuningResultGraph()
        {
            // Each selected wave is removed first, with `selectGridNum` set to each column's index
            // before its delete event is raised.
            foreach (var column in ColumnDataSourceList)
            {
                // Here selectGridNum is set to the wave index used by RefreshGraph.
                selectGridNum = column.MASFileData.WaveGraphics.Index;
                if (column.IsSelected)
                {
                    ReceiveDeleteGraphDataEventHandler?.Invoke();
                }
            }
            // The graph update event fires between the removal pass and the re-add pass, with
            // every selected series cleared.
            UpdateGraphDataEventHandler?.Invoke();
            foreach (var column in ColumnDataSourceList)
            {
                selectGridNum = column.MASFileData.WaveGraphics.Index;
                // Columns labelled with the connecting text are not added back, even when checked.
                if (column.ColumnName != Properties.Resources.MsgConnecting &&
                    column.IsSelected)
                {
                    ReceiveAddGraphDataEventHandler?.Invoke();
                    LineColorChangeDataEventHandler?.Invoke();
                }
            }
        }

        /// <summary>
        /// MotorAutoSetupウィンドウのページViewModelを取得
        /// </summary>
        /// <returns>ウィンドウのViewModel</returns>
        public MotorAutoSetupWindowVm GetPageVm()
        {
            // Returns null when the window's DataContext is not a `MotorAutoSetupWindowVm`.
            return motorAutoSetupWindow.DataContext as MotorAutoSetupWindowVm;
        }

        public void SetupCulture(System.Globalization.CultureInfo culture)
        {
            // Sets the default culture for threads that do not set their own, and sets the
            // resource culture, so later strings load in the chosen language.
            System.Globalization.CultureInfo.DefaultThreadCurrentCulture = culture;
            System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = culture;
            Properties.Resources.Culture = culture;
        }

        /// <summary>
        /// 解析データをコピーするダイアログを開く
        /// </summary>
        public void StartCopyMASDataDialog()
        {
            // A new copy dialog is built each time and shown modally only with the expected view
            // model.
            this.copyMASDataDialog = new CopyMASDataDialog();
            if (this.copyMASDataDialog.DataContext as CopyMASDataDialogVm != null)
            {
                this.copyMASDataDialog.ShowDialog();
            }
        }

        /// <summary>
        /// 解析データをコピーするダイアログを閉じる
        /// </summary>
        private void CloseCopyMASDataDialog()
        {
            // Close is called only when a dialog has been created; the field keeps its reference
            // afterwards.
            if (this.copyMASDataDialog != null)
            {
                this.copyMASDataDialog.Close();
            }
        }

        /// <summary>
        /// 編集列ダイアログを閉じる処理
        /// </summary>
        private void CloseEditMASDataColumnDialog()
        {
            if (this.editMASDataColumnDialog != null)
            {
                this.editMASDataColumnDialog.Close();
            }
        }

        /// <summary>
        /// パラメータの書き込みダイアログを閉じる
        /// </summary>
        private void CloseParameterWriteDialog()
        {
            if (this.parameterWriteDialog != null)
            {
                this.parameterWriteDialog.Close();
            }
        }

        /// <summary>
        /// EEPROM書き込みダイアログを閉じる
        /// </summary>
        private void CloseWriteEepromDialog()
        {
            if (this.writeEepromDialog != null)
            {
                this.writeEepromDialog.Close();
            }
        }

        /// <summary>
        /// ダイアログを閉じる
        /// </summary>
        private void CloseDialog()
        {
            // Owned windows of the main window are scanned from last to first because closing one
            // removes it from `OwnedWindows`, which would shift the indexes of a forward loop.
            int ownCount = Application.Current.MainWindow.OwnedWindows.Count;
            if (ownCount > 0)
            {
                for (int num = ownCount - 1; num >= 0; --num)
                {
                    // Only `MessageDialog` instances are closed; other owned windows, such as this
                    // manager's own window, stay open.
                    MessageDialog md = Application.Current.MainWindow.OwnedWindows[num] as MessageDialog;
                    if (md != null)
                    {
                        md.Close();
                    }
                }
            }
            // The four tracked dialogs are then closed directly, whether or not the main window
            // owns them.
            this.CloseCopyMASDataDialog();
            this.CloseEditMASDataColumnDialog();
            this.CloseWriteEepromDialog();
            this.CloseParameterWriteDialog();
        }


        #region イベント処理
        /// <summary>
        /// ウィンドウ終了処理
        /// </summary>
        private void MotorAutoSetupWindow_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {
            //画面クローズ時に実施するアンプの状態確認に関する処理
            this.isCloseWindow = true;

            // Closing goes through these checks in order: measurement in progress, unsent
            // parameters while connected, closing the dialogs, then the save prompt. Any cancel
            // stops the sequence.
            var IsWriteCheckUnsendParameter = false;
            MotorAutoSetupWindowVm viewModel = this.motorAutoSetupWindow.DataContext as MotorAutoSetupWindowVm;
            // While step 2 tuning, measurement or step 3 tuning is running, the close is always
            // refused, and the flag is reset so a later `Close` call works.
            if (this.ServoAmp.IsStep2Tuning || this.ServoAmp.IsMeasuring || this.ServoAmp.IsStep3Tuning)
            {
                viewModel?.ShowMessageDialog(Properties.Resources.MsgCannotCloseMeasuring,MessageDialog.MessageTypes.OK);
                this.isCloseWindow = false;
                e.Cancel = true;
                return;
            }

            // Unsent parameters are only checked while the amplifier is connected, because writing
            // them needs a connection.
            if (this.ServoAmp.GetAmpState() != ServoAmp.ConnectionState.DisConnect)
            {
                foreach (ParametersConfig pc in this.ServoAmp.Parameters.GetAllParameter())
                {
                    if (pc.DisplayValue != pc.SettingValue)
                    {
                        IsWriteCheckUnsendParameter = true;
                        break;
                    }
                }
                if (IsWriteCheckUnsendParameter)
                {
                    // Yes runs the write checks and dialog, and then closing continues; No
                    // continues without writing; Cancel or a missing result aborts the close.
                    MessageBoxResult? writeResult = viewModel?.ShowMessageDialog(Properties.Resources.MsgWriteCheckUnsentParameter, MessageDialog.MessageTypes.YesNoCancel);
                    switch (writeResult)
                    {
                        case MessageBoxResult.Yes:
                            this.WriteCommandExec();
                            break;
                        case MessageBoxResult.No:
                            break;
                        case MessageBoxResult.Cancel:
                        default:
                            this.isCloseWindow = false;
                            e.Cancel = true;
                            return;
                    }
                }
            }

            // Dialogs are closed before the save prompt, so the prompt is the only dialog left
            // open.
            this.CloseDialog();
            
            // When connected, the save prompt offers Cancel; when disconnected, it offers only Yes
            // or No.
            if (Instance.ServoAmp.GetAmpState() != ServoAmp.ConnectionState.DisConnect)
            {
                MessageBoxResult? saveResult = viewModel?.ShowMessageDialog(Properties.Resources.MsgCheckSaveParameter, MessageDialog.MessageTypes.YesNoCancel);
                switch (saveResult)
                {
                    case MessageBoxResult.Yes:
                        this.SaveCommandExec();
                        break;
                    case MessageBoxResult.No:
                        break;
                    case MessageBoxResult.Cancel:
                    default:
                        this.isCloseWindow = false;
                        e.Cancel = true;
                        break;
                }
            }
            else
            {
                // Any result other than Yes or No, including null, falls to the default branch and
                // cancels the close.
                MessageBoxResult? saveResult = viewModel?.ShowMessageDialog(Properties.Resources.MsgCheckSaveParameter, MessageDialog.MessageTypes.YesNo);
                switch (saveResult)
                {
                    case MessageBoxResult.Yes:
                        this.SaveCommandExec();
                        break;
                    case MessageBoxResult.No:
                        break;
                    default:
                        this.isCloseWindow = false;
                        e.Cancel = true;
                        break;
                }
            }
        }

        

        /// <summary>
        /// ウィンドウクローズ後処理
        /// </summary>
        private void MotorAutoSetupWindow_Closed(object sender, EventArgs e)
        {
            // 変数、プロパティ初期化
            this.ServoAmp.ClrMotorTypeEvent();
            // The motor type handlers are removed from the old amplifier before it is replaced, so
            // it stops raising events into this manager.
            this.ServoAmp = new ServoAmp();

            // New empty lists replace the old ones, so earlier sessions' files and columns are
            // dropped.
            this.MASFileList = new List<MASFileData>();
            this.ColumnDataSourceList = new List<TuningResultColumnData>();

            this.nowCheckNum = 0;
            // Counters and indexes return to their starting values, so the next session's first
            // unsaved wave again gets index 1 and its first check again raises change.
            this.waveIndex = 1;
            this.selectGridNum = 0;
            this.oldCheckNum = 0;
            this.SelectWaveDataIndex = 0;

            this.isCloseWindow = false;

            // Clearing the field makes `IsWindowVisible` false and lets `Start` create a new
            // window.
            motorAutoSetupWindow = null;
        }
        #endregion イベント処理
    }
}
