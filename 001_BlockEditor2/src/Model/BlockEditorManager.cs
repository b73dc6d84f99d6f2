/*
 * Runs the block editor window through one shared instance. Start builds the window and its view
 * model, resets the navigation and undo managers, loads data from the drive or a file, then shows
 * the window. Opening, saving, reading and writing go through delegates the host assigns before
 * use. Around each call the manager runs Params.DicToParamaters/DicToBlocks after loading, or
 * ParamatersToDic/BlocksToDic before storing. AmpRAMSync records whether the data matches drive
 * RAM, EEPROM or neither, and IsEdited records unsaved changes; the view model's button state is
 * refreshed after each change of AmpRAMSync. Closing the window clears its reference and raises
 * WindowVisibilityChanged(false).
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Windows;
using System.Windows.Forms.Integration;
using BlockEditor2.View;
using BlockEditor2.ViewModel;
using SolveRex;

namespace BlockEditor2.Model
{
    /// <summary>BlockEditorWindow動作管理クラス</summary>
    public class BlockEditorManager
    { // マネージャ
        /// <summary>
        /// Online, Offline and Disconnect are aliases sharing the values of Connect and DisConnect,
        /// so ConnectionState.Online == ConnectionState.Connect is true.
        /// </summary>
        public enum ConnectionState { Connect, DisConnect, ReConnect, Online = Connect, Offline = DisConnect, Disconnect = DisConnect }
        /// <summary>モーター種別</summary>
        public enum MotorTypes { Rotary, Linear, Rotation = Rotary } // 列挙型
        /// <summary>編集中のパラメータ種別</summary>
        internal enum Modes
        {
            /// <summary>ドライバRAM</summary>
            Online,
            /// <summary>ドライバEEPROM</summary>
            OnlineEEP,
            /// <summary>ファイル</summary>
            File
        }
        /// <summary>
        /// Set by OpenParams, ReadParams, WriteParams and SetRamSyncType to track which drive
        /// stores hold the current data.
        /// </summary>
        internal enum SyncState
        {
            /// <summary>ドライバRAMに送信</summary>
            SyncRAM,
            /// <summary>ドライバRAMとEEPROMに送信</summary>
            SyncRAM_SyncEEP,
            /// <summary>なにもしない</summary>
            NotSync
        }

        /// <summary>開始時に行う動作の種別</summary>
        public enum StartTypes
        {
            /// <summary>ドライバRAMを開く</summary>
            /// <remarks>非プリント動作時の直接呼び出し用</remarks>
            Online,
            /// <summary>ファイルを開く</summary>
            File,
            /// <summary>デフォルトファイルを開く</summary>
            Default,
            // 呼び出し元（メニュー26, SampleProject）での名前
            FromAmp = Online,
            /// <summary>
            /// These aliases share values with the members above, so a switch case on File also
            /// matches FromFile, and Offline behaves as Default.
            /// </summary>
            FromFile = File,
            FromDefault = Default,
            Offline = Default,
        }
        /// <summary>
        /// The one shared instance; the constructor is private, so no other can be made.
        /// </summary>
        public static BlockEditorManager Instance { get; } = new BlockEditorManager();

        private object? vmObject; // WPF types stay out of the field layout, so the class loads where WPF is missing
        /// <summary>
        /// The cast runs on each access. Before Start, vmObject is null and the getter yields null,
        /// which the vm?. calls below rely on.
        /// </summary>
        private BlockEditorWindowVm vm { get => (BlockEditorWindowVm)vmObject!; set => vmObject = value; }
        /// <summary>ブロックホーミングのバージョン</summary>
        private int blockVersion = 0; // ブロックバージョン
        /// <summary>ブロックエディターのウィンドウ</summary>
        private object? windowObject;
        /// <summary>
        /// Null before Start, after a failed load in SetRamSyncType, and after the window's Closed
        /// event.
        /// </summary>
        private BlockEditorWindow? blockEditorWindow { get => (BlockEditorWindow?)windowObject; set => windowObject = value; }

        /// <summary>モーター種別を取得/設定</summary>
        public MotorTypes MotorType { get; set; } = MotorTypes.Rotary;

        /// <summary>ブロック数を取得/設定</summary>
        public int BlockCount { get; set; } = 256;
        /// <summary>パラメータ可変範囲情報を取得/設定</summary>
        public List<ParametersConfig> ParametersConfigs { get; set; } = new List<ParametersConfig>();

        /// <summary>ピン配置情報を取得/設定</summary>
        public List<PinsConfig> PinsConfigs { get; set; } = new List<PinsConfig>();

        /// <summary>ウォッチピン配置情報を取得/設定</summary>
        public List<PinsConfig> WatchPinsConfigs { get; set; } = new List<PinsConfig>();

        /// <summary>パラメータを取得</summary>
        public Params Params { get; private set; } = new Params();

        /// <summary>モニタ動作</summary>
        public Func<MonitorData, bool>? PANATERM6ReadMonitorData { get; set; } = null;
        /// <summary>パナターム6から呼び出される実装に依存したドライバRAMからの取得動作</summary>
        public Func<Params, bool>? PANATERM6ReadParams { get; set; } = null;
        /// <summary>パナターム6から呼び出される実装に依存したドライバRAMとEEPROMへの送信動作</summary>
        public Func<Params, Params.WriteTypes, bool>? PANATERM6WriteParams { get; set; } = null;
        /// <summary>パナターム6から呼び出される実装に依存したファイルへの保存動作</summary>
        public Func<Params, string, bool>? PANATERM6SaveParams { get; set; } = null;
        /// <summary>パナターム6から呼び出される実装に依存したファイルからのオープン動作</summary>
        public Func<Params, string, int>? PANATERM6OpenParams { get; set; } = null;
        /// <summary>コメント編集ダイアログから呼び出される実装に依存した動作</summary>
        public Func<bool>? PANATERM6CommentSet { get; set; } = null;

        /// <summary>呼び出し元がパナターム7かどうかを設定/設定</summary>
        public bool IsCallPanaterm7 { get; set; } = false;

        /// <summary>編集されているか</summary>
        /// <remarks>true:編集済み</remarks>
        internal bool IsEdited { get; set; } = false;


        /// <summary>コンストラクタ</summary>;
        private BlockEditorManager()
        {
        }
        /// <summary>ウィンドウ表示監視イベント</summary>
        public event Action<bool>? WindowVisibilityChanged;

        /// <summary>ブロックホーミングバージョンを取得/設定</summary>
        public int BlockVersion
        {
            get => blockVersion;
            set
            {
                // Accepts only versions that are keys of BlockItem.SupportedBlocks; any other
                // value stores 0 instead.
                if (BlockItem.SupportedBlocks.ContainsKey(value))
                {
                    blockVersion = value;
                }
                else
                {
                    blockVersion = 0;
                }
            }
        }
        /// <summary>単位文字列を取得</summary>
        public string VelocityUnit => MotorType == MotorTypes.Rotary ? "r/min" : "mm/s";
        /// <summary>ウィンドウが表示されているかどうかを取得</summary>
        public bool IsWindowVisible => windowObject != null;
        /// <summary>ファイルの保存を促すメッセージダイアログが表示されているか</summary>
        /// <remarks>false:表示されている</remarks>
        public bool IsShowFileSaveMessageDialogCancel { get; set; }

        /// <summary>送信状態</summary>
        internal SyncState AmpRAMSync { get; set; }



        /// <summary>BlockEditorWindowを開始します</summary>
        /// <param name="type">BlockEditorWindowを開始させる動作を指定します</param>
        /// <param name="state">ドライバの状態を指定します</param>
        /// <returns>開始結果を表します</returns>
        public bool Start(StartTypes type, ConnectionState state)
        {
            // Each Start creates a new window, and the view model is taken from that window's
            // DataContext.
            blockEditorWindow = new BlockEditorWindow();
            vm = blockEditorWindow.DataContext as BlockEditorWindowVm;

            // 何かおかしい。
            if (vm == null) return false;

            // 連結
            blockEditorWindow.Closed += vm.OnClose;
            // The view model handles this window's Closing and Closed events; the manager adds its
            // own Closed handler in ShowBlockEditorWindow.
            blockEditorWindow.Closing += vm.OnClosing;

            // ドライバの状態に応じてボタン有効無効を設定
            vm.NotifyAmpState(state);
            // Button states are set from the connection state before loading and refreshed again
            // after the window is shown.
            vm.UpdateButtonEnabled();

            // Must run after vm is set, because the undo manager receives it.
            InitManagers();

            // Loads from the drive or a file according to type. On failure nothing is shown and
            // blockEditorWindow is already null.
            bool result = SetRamSyncType(type);
            if (result == false) return false;

            // In the modal case this returns only after the window closes, so Start returns true
            // at the end of the editing session.
            ShowBlockEditorWindow();

            return true;
        }

        /// <summary>ウィンドウをアクティブにします</summary>
        public void Activate()
        {
            // Activate, Close and Hide need a window from Start that is still open, since the
            // Closed handler and a failed load set blockEditorWindow to null.
            blockEditorWindow.Activate();
        }
        /// <summary>ウィンドウを閉じる</summary>
        /// <remarks>座標などが保持されなくなるので利用時は、注意してください。</remarks>
        public void Close()
        {
            // Closing raises Closed, which clears the reference, so the window cannot be shown
            // again; Hide keeps it.
            blockEditorWindow.Close();
        }
        /// <summary>ウィンドウを非表示にする</summary>
        public void Hide()
        {
            blockEditorWindow.Hide();
        }

        /// <summary>Ampの状態を変更する</summary>
        /// <param name="state">Ampの状態</param>
        public void NotifyAmpState(ConnectionState state)
        {
            // Does nothing before Start, because vm is null then.
            vm?.NotifyAmpState(state);
        }

        /// <summary>メッセージを表示する</summary>
        /// <param name="message">表示する内容</param>
        public void ShowMessageDialog(string message)
        {
            // Always uses the Yes/Cancel dialog type.
            vm?.ShowMessageDialog(message, MessageDialog.MessageTypes.YesCancel);
        }
        /// <summary>指定したカルチャでカルチャを設定する</summary>
        /// <param name="culture">カルチャー</param>
        public void SetupCulture(CultureInfo culture)
        {
            // スレッドのカルチャとUIカルチャを再設定
            CultureInfo.DefaultThreadCurrentCulture = culture;
            // Properties.Resources reads its Culture property on each lookup, so strings fetched
            // after this call use the new culture.
            CultureInfo.DefaultThreadCurrentUICulture = culture;

            // リソースで使われているカルチャを再設定する。
            Properties.Resources.Culture = culture;
        }

        internal int OpenParams(string path)
        {
            // PANATERM6OpenParams must be assigned. It fills Params and returns 0 on success or
            // another number on failure, which is passed back unchanged.
            int result = PANATERM6OpenParams(Params, path);

            // 成功なら、vmの内容を更新
            if (result == 0)
            {
                // Moves the loaded data into parameter and block objects. Data from a file is not
                // tied to the drive, so AmpRAMSync becomes NotSync and the data counts as
                // unedited.
                Params.DicToParamaters();
                Params.DicToBlocks();
                AmpRAMSync = SyncState.NotSync;
                vm.UpdateButtonEnabled();
                IsEdited = false;
                // The default file shows the FromDefault label in the title instead of its path;
                // any other path shows only its file name.
                if (path == Properties.Resources.DefaultPath)
                {
                    blockEditorWindow.Title = String.Format(Properties.Resources.WindowTitle, Properties.Resources.FromDefault);
                }
                else
                {
                    blockEditorWindow.Title = String.Format(Properties.Resources.WindowTitle, Path.GetFileName(path));
                }
            }
            return result;
        }

        internal bool SaveParams(string path)
        {
            // Current edits are pushed into Params before the delegate runs, so the saved data
            // matches the objects being edited. IsEdited is cleared only on success, and
            // AmpRAMSync is left as it was.
            Params.ParamatersToDic();
            Params.BlocksToDic();
            bool result = PANATERM6SaveParams(Params, path);
            if (result)
            {
                IsEdited = false;
            }
            return result;
        }
        internal bool ReadParams()
        {
            // On success the drive's data replaces the edited objects and counts as matching both
            // RAM and EEPROM. IsEdited is not reset here.
            bool result = PANATERM6ReadParams(Params);

            if (result)
            {
                Params.DicToParamaters();
                Params.DicToBlocks();
                AmpRAMSync = SyncState.SyncRAM_SyncEEP;
                vm.UpdateButtonEnabled();
                blockEditorWindow.Title = String.Format(Properties.Resources.WindowTitle, Properties.Resources.FromAmp);
            }
            return result;
        }

        internal bool WriteParams(Params.WriteTypes type)
        {
            // As in SaveParams, edits are moved into Params before the delegate runs.
            Params.ParamatersToDic();
            Params.BlocksToDic();
            bool result = PANATERM6WriteParams(Params, type);
            if (result)
            {
                // An EEPROM write marks both RAM and EEPROM as matching; any other write type
                // marks RAM only.
                if (type == Params.WriteTypes.EEPROM)
                {
                    AmpRAMSync = SyncState.SyncRAM_SyncEEP;
                }
                else
                {
                    AmpRAMSync = SyncState.SyncRAM;
                }
                vm.UpdateButtonEnabled();
            }
            return result;
        }

        internal bool CommentSet()
        {
            // A successful comment edit counts as an unsaved change.
            bool result = PANATERM6CommentSet();
            if (result)
            {
                IsEdited = true;
            }
            return result;
        }

        /// <summary>
        /// The delegate fills monitor in place; MonitorManager calls this from a pool thread.
        /// </summary>
        internal bool UpdateMonitor(MonitorData monitor)
            => PANATERM6ReadMonitorData(monitor);

        // BlockEditorWindow が 再表示できなくなった場合は生成して代入してください。
        private void BlockEditorWindow_Closed(object? sender, EventArgs e)
        {
            // After this, IsWindowVisible is false and Start must be called to show the editor
            // again.
            this.blockEditorWindow = null;
            this.WindowVisibilityChanged?.Invoke(false);
        }
        void InitManagers()
        {
            // Resets per-session state: the save-prompt flag, the navigation history and the undo
            // history.
            Instance.IsShowFileSaveMessageDialogCancel = true;
            // マネージャの初期化
            NavigationManager.Instance.Initialize();
            UndoManager.Instance.Initialize();
            // Undoマネージャにvmを設定
            UndoManager.Instance.SetVm(vm);
        }
        bool SetRamSyncType(StartTypes type)
        {
            switch (type)
            {
                case StartTypes.Online:
                    // Online reads the drive, File calls vm.OpenFile() with no path, and Default
                    // opens the resource's default path. Each failure drops the window reference
                    // and returns false before the window is shown.
                    if (vm.ReadAmp() == false)
                    {
                        blockEditorWindow = null;
                        return false;
                    }
                    AmpRAMSync = BlockEditorManager.SyncState.SyncRAM_SyncEEP;
                    break;
                case StartTypes.File:
                    if (vm.OpenFile() == false)
                    {
                        blockEditorWindow = null;
                        return false;
                    }
                    AmpRAMSync = BlockEditorManager.SyncState.NotSync;
                    break;
                case StartTypes.Default:
                    if (vm.OpenFile(Properties.Resources.DefaultPath) == false)
                    {
                        blockEditorWindow = null;
                        return false;
                    }
                    AmpRAMSync = BlockEditorManager.SyncState.NotSync;
                    break;
                // Named values never reach this case, since the aliases map onto the three cases
                // above; any other value returns true with AmpRAMSync unchanged.
                default:
                    break;
            }
            return true;
        }

        void ShowBlockEditorWindow()
        {
            // Subscribed before showing, so the handler runs however the window is closed.
            blockEditorWindow.Closed += BlockEditorWindow_Closed;

            // With IsCallPanaterm7 set, the window is modal, owned by the application's main
            // window when one exists, and reported as not visible. Otherwise it is modeless,
            // reported visible, and enabled for keyboard input from a Windows Forms host.
            if (IsCallPanaterm7)
            {
                // パナターム7から呼ばれているとき
                var window = Application.Current?.MainWindow;
                if (window != null)
                {
                    blockEditorWindow.Owner = window;
                }
                WindowVisibilityChanged?.Invoke(false);
                // ShowDialog blocks until the window closes, so the button refresh below runs
                // after closing.
                blockEditorWindow.ShowDialog();
            }
            else
            {
                ElementHost.EnableModelessKeyboardInterop(blockEditorWindow);
                blockEditorWindow.Show();
                WindowVisibilityChanged?.Invoke(true);
            }

            // ボタンの活性/非活性を更新
            vm.UpdateButtonEnabled();
        }
    }
}
