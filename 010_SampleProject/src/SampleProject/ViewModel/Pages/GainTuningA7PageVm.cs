/*
 * Backs a gain-tuning page: it shows a chosen preset's subset of the selected drive's setting
 * parameters, refreshes them from the drive every second, and writes user edits to drive RAM.
 * Shown rebuilds the preset lists in PanatermManager, picks a preset, starts polling and sets
 * SelectedAmp; the TargetPreset and SelectedAmp setters both rebuild TargetParameters. Edits
 * arrive through each parameter's ParameterValueChangeEventHandler in Param_PropertyChanged, while
 * the polling path detaches that handler before overwriting values. The two paths share
 * changingParameterList so that polling never overwrites a value being written. Preset files can
 * be loaded into PanatermManager, and the EEPROM, Config and soft-reset commands pause connection
 * polling around background work behind a splash.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using static SampleProject.Model.WaveGraphic.WaveGraphicData;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.A7PostAutoTuning;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.FrequencyCharacteristic;

namespace SampleProject.ViewModel.Pages
{
    /// <summary>
    /// ゲイン調整(A7/暫定ページ)のページ
    /// </summary>
    public class GainTuningA7PageVm : PageVmBase, IDeviceConnectionChanged
    {
        #region メンバ変数

        /// <summary>
        /// Filter for the open-file dialog in ReadPresetParameterCommandExecute, so only files with
        /// the .prm7 extension are offered.
        /// </summary>
        private static readonly string DataFileFilter = "PANATERM ver.7 Parameter Data File|*.prm7";

        /// <summary>
        /// プリセットパラメータ群
        /// </summary>
        public class ParameterPreset
        {
            /// <summary>
            /// 監視対象のパラメータIDリスト
            /// </summary>
            public List<LightParameter> TargetParameters { get; set; } = new List<LightParameter>();

            /// <summary>
            /// プリセット名
            /// </summary>
            public string PresetName { get; set; }

            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="name">パラメータプリセット名</param>
            /// <param name="parameters">パラメータプリセット内容(パラメータ情報)</param>
            public ParameterPreset(string name, List<Parameter> parameters)
            {
                // Each Parameter becomes a LightParameter in input order. Duplicates are kept, and
                // an empty list gives a preset with no targets.
                this.PresetName = name;
                foreach (var item in parameters)
                {
                    this.TargetParameters.Add(new LightParameter(item));
                }
            }

            /// <summary>
            /// ターゲットパラメータIDリストを取得
            /// </summary>
            public List<int> GetTargetIdList()
            {
                // Ids come back in TargetParameters order, one per entry, and duplicates are
                // repeated. The polling path sends this list to the drive as one read request.
                List<int> targetIdList = new List<int>();
                foreach (var item in this.TargetParameters)
                    targetIdList.Add(item.Id);
                return targetIdList;
            }
        }

        #endregion
        #region プロパティ

        /// <summary>
        /// Resolves to whichever parent the constructor stored, preferring the post-auto-tuning
        /// parent. If the constructor got neither parent type, this is null, and every splash or
        /// dialog call made through it would fail.
        /// </summary>
        public PageVmBase CurrentParentVm => (this.a7PostAutoTuningPagePageVm == null) ? loggingFrequencyCharacteristicPageVm as PageVmBase : a7PostAutoTuningPagePageVm as PageVmBase;

        /// <summary>
        /// 編集対象のパラメータ群
        /// </summary>
        public ObservableCollection<Parameter> TargetParameters { get; set; } = new ObservableCollection<Parameter>();

        /// <summary>
        /// 編集対象のドライバ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get
            {
                return currentAmp;
            }
            set
            {
                // The order matters: IsOnline is raised before the parameter list is rebuilt, and
                // IsVisibleSoftReset is raised last because it reads the new amp.
                currentAmp = value;
                OnPropertyChanged(() => this.SelectedAmp);
                OnPropertyChanged(() => this.IsOnline);
                // Rebuilds TargetParameters from the new amp and the current preset, and does
                // nothing while either is still null.
                UpdateTargetParameters(currentAmp);
                OnPropertyChanged(() => this.IsVisibleSoftReset); // SelectedAmpの値が決まってからチェックする必要があるので、settersで呼び出す
            }
        }

        /// <summary>
        /// Ampオンラインフラグ
        /// </summary>
        public bool IsOnline
        {
            get
            {
                // A null amp gives false. An amp that reports online but has IsUsbBP set also
                // counts as offline for this page.
                return (SelectedAmp?.IsOnline == true && SelectedAmp?.IsUsbBP == false);
            }
        }

        /// <summary>
        /// プリセットパラメータ群
        /// </summary>
        public ParameterPreset TargetPreset
        {
            get
            {
                return targetPreset;
            }
            set
            {
                // Assigning a preset rebuilds the parameter list against the current amp, so
                // changing either the preset or the amp refreshes what the page shows.
                this.targetPreset = value;
                OnPropertyChanged(() => this.TargetPreset);
                UpdateTargetParameters(SelectedAmp);
            }
        }

        #region コマンド

        /// <summary>
        /// EEPROM書き込み
        /// </summary>
        public DelegateCommand WriteEEPROMCommand { get; private set; }

        /// <summary>
        /// Configコマンド
        /// </summary>
        public DelegateCommand ConfigCommand { get; private set; }

        /// <summary>
        /// ソフトリセットコマンド
        /// </summary>
        public DelegateCommand SoftResetCommand { get; private set; }

        /// <summary>
        /// プリセット読み込みコマンド
        /// </summary>
        public DelegateCommand ReadPresetParameterCommand { get; set; }

        /// <summary>
        /// プリセット設定画面表示コマンド
        /// </summary>
        public DelegateCommand ReadParameterPresetSettingCommand { get; set; }
        #endregion
        #endregion

        #region メソッド
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="parentPageVm">親ページVm</param>
        public GainTuningA7PageVm(PageVmBase parentPageVm)
        {
            // At most one of the two readonly parent fields is set. CurrentParentVm and
            // ExecuteSoftResetCommand both branch on which one it is.
            if (parentPageVm is A7PostAutoTuningPageVm)
            {
                a7PostAutoTuningPagePageVm = (A7PostAutoTuningPageVm)parentPageVm;
            }
            else if (parentPageVm is LoggingFrequencyCharacteristicPageVm)
            {
                loggingFrequencyCharacteristicPageVm = (LoggingFrequencyCharacteristicPageVm)parentPageVm;
            }

            // Commandオブジェクト初期化
            ReadPresetParameterCommand = new DelegateCommand(ReadPresetParameterCommandExecute);
            ReadParameterPresetSettingCommand = new DelegateCommand(ExecuteReadParameterPresetSettingCommand);
            WriteEEPROMCommand = new DelegateCommand(ExecuteWriteEEPROMCommand);
            ConfigCommand = new DelegateCommand(ExecuteConfigCommand);
            SoftResetCommand = new DelegateCommand(ExecuteSoftResetCommand);
        }

        /// <summary>
        /// ソフトリセットボタンの表示状態を取得
        /// <para>ソフトリセットでパラメータを更新できるドライバかどうかで判定している</para>
        /// </summary>
        public bool IsVisibleSoftReset
        {
            get
            {
                if (SelectedAmp == null)
                {
                    // SelectedAmpの値が決まっていないときはfalseを返却
                    return false;
                }

                // Only the first child of the amp decides visibility. An amp with no children
                // would throw here rather than return false.
                return SelectedAmp.Childs[0].CanUpdateParameterBySoftReset();
            }
        }

        /// <summary>
        /// Runs each time the page is shown: rebuild presets, choose a preset, start polling if
        /// allowed, then bind the selected amp.
        /// </summary>
        public override void Shown()
        {
            // プリセットのパラメータ属性を再設定（先に実施しないと、パラメータ監視開始時にエラーが発生する可能性がある）
            ResetPresetList();

            // The name comes from the page's saved preset name. If none was saved, the first
            // default preset name is used, or an empty string if there are no defaults.
            var selectedPresetName = string.IsNullOrEmpty(PanatermManager.Instance.SelectedPresetParameterNameOnGainTuningPage)
                ? PanatermManager.Instance.PresetParameterDefaultDatas.Keys.FirstOrDefault() ?? string.Empty
                : PanatermManager.Instance.SelectedPresetParameterNameOnGainTuningPage;
            // If the name is not a key in PresetParameterDatas, the first default preset's list is
            // used instead. When the defaults are also empty, the next line falls back to an empty
            // list, giving a preset that watches nothing.
            var selectedPresetParameters = PanatermManager.Instance.PresetParameterDatas.ContainsKey(selectedPresetName) ?
                PanatermManager.Instance.PresetParameterDatas[selectedPresetName]
                : PanatermManager.Instance.PresetParameterDefaultDatas.Values.FirstOrDefault();
            // This is set before SelectedAmp. On a first show the setter's rebuild returns early
            // because SelectedAmp is still null, and the SelectedAmp assignment below performs the
            // rebuild.
            TargetPreset = new ParameterPreset(selectedPresetName, selectedPresetParameters ?? new List<Parameter>());

            // Under a logging-frequency parent, polling starts only when that parent has parameter
            // polling enabled. Under any other parent it always starts.
            var parentLoggingFreqVm = CurrentParentVm as LoggingFrequencyCharacteristicPageVm;
            if (parentLoggingFreqVm != null)
            {
                if (parentLoggingFreqVm.IsEnableParameterPolling)
                {
                    StartPolling();
                }
            }
            else
            {
                StartPolling();
            }

            // Uses the first device in EditDevices flagged IsSelected. With none flagged
            // SelectedAmp becomes null, and the page shows no parameters and reports offline.
            SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected == true).FirstOrDefault();
            OnPropertyChanged(() => IsOnline);


            // 表示中のダイアログのVm獲得
            IEnumerable<Window> windows = Application.Current.Windows.OfType<Window>();
            List<DialogVmBase> tempVmList = new List<DialogVmBase>();
            windows.ToList().ForEach(window =>
            {
                if (window?.DataContext is DialogWindowVm windowVm)
            {
                tempVmList.Add(windowVm.DialogPageVm as DialogVmBase);
            }
            });
        }

        /// <summary>
        /// Unsubscribes from the one-second tick and from every listed parameter, so neither a late
        /// poll nor an edit reaches this instance after it closes.
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            StopPolling();

            foreach (var item in this.TargetParameters)
            {
                item.ParameterValueChangeEventHandler -= Param_PropertyChanged;
            }

            return false; // Trueにするとキャンセル
        }

        /// <summary>
        /// DeviceConnectionChangedのハンドラで、IDeviceConnectionChangedのメンバ関数です。
        /// </summary>
        /// <param name="devs">デバイスのリスト</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Re-evaluates IsOnline only when the changed devices include the amp this page is
            // editing. Other devices' changes are ignored.
            if (devs.Contains(SelectedAmp))
            {
                OnPropertyChanged(() => IsOnline);
            }
        }

        /// <summary>
        /// ポーリング開始
        /// </summary>
        public void StartPolling()
        {
            // 念のため
            PollingManager.Instance.Event_Every1sec -= PollingMethod;
            // Removing the handler first makes this idempotent: repeated Shown calls leave exactly
            // one subscription, not one per call.
            PollingManager.Instance.Event_Every1sec += PollingMethod;
        }

        /// <summary>
        /// ポーリング停止
        /// </summary>
        public void StopPolling()
        {
            PollingManager.Instance.Event_Every1sec -= PollingMethod;
        }

        /// <summary>
        /// プリセットドロップ(D&amp;D)のイベントハンドラ
        /// </summary>
        /// <param name="files">ドロップされたファイルのパス</param>
        public void DropParameterFile(string[] files)
        {
            P7Log.Print(P7LogTypes.Normal, "プリセットファイルD&D 開始");
            // More than one dropped file is rejected with an alert and nothing is loaded.
            // Otherwise the single path goes through the same load routine as the open-file
            // command.
            if (files.Length > 1)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                Resources.MsgErrFileDragAndDrop,
                                                Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Abnormal, "プリセットファイルD&D 終了(複数ファイルでエラー)");
                return;
            }

            // ReadParameterFile is async void, so this returns before the load finishes and the
            // end log line is written early.
            ReadParameterFile(files[0]);
            P7Log.Print(P7LogTypes.Normal, "プリセットファイルD&D 終了");
        }

        /// <summary>
        /// プリセットパラメータファイルの読み込み処理
        /// </summary>
        /// <param name="filePath">プリセットパラメータファイルのファイルパス</param>
        public async void ReadParameterFile(string filePath)
        {
            // ファイル読み込み
            this.CurrentParentVm.ShowSplash(Resources.MsgReadingFileContents, null);

            // These locals are filled on the worker thread and read after the await. They decide
            // which message, if any, is shown.
            var dummyParameters = new List<Parameter>();
            var productNo = string.Empty;
            var errorMessage = string.Empty;
            FileLoadResult readResult = FileLoadResult.Success;
            bool isEnablePrmPresetFile = false;
            bool isLimitOver = false;

            // Loading runs off the UI thread while the parent shows a splash. Results come back
            // only through the captured locals above.
            await Task.Run(() =>
            {
                // 見た目上なるべくスプラッシュを見せる
                DateTime startTime = DateTime.Now;

                // panatermパラメータファイル
                readResult = PrmObjFileIO.LoadParameterFile(filePath, out dummyParameters, out productNo, out errorMessage, true, PanatermManager.Instance.IsMakerMode == false);
                if (readResult == FileLoadResult.Success)
                {
                    // The count of loaded preset files is capped at MaxPresetFileDataCnt (100).
                    // Reaching it turns a successful read into AnotherError, and isLimitOver
                    // selects the limit message instead of errorMessage.
                    if (PanatermManager.Instance.PresetParameterFileDatas.Count >= MaxPresetFileDataCnt)
                    {
                        readResult = FileLoadResult.AnotherError;
                        isLimitOver = true;
                    }
                    else
                    {
                        // プリセット向けにファイルからパラメータ一覧として取り出す
                        isEnablePrmPresetFile = dummyParameters.Count(x => x.IsPresetFavorite) > 0;
                        // A file counts as a preset only if at least one parameter has
                        // IsPresetFavorite. The whole parameter list is then registered, not only
                        // the flagged entries.
                        if (isEnablePrmPresetFile)
                        {
                            // 同名のプリセットが既にある場合は、ファイル名に連番を付けて登録する
                            var presetFileName = Path.GetFileNameWithoutExtension(filePath);
                            // Scans every existing key. needRename stays true if any key equals
                            // the file name without extension.
                            bool needRename = false;
                            foreach (var item in PanatermManager.Instance.PresetParameterFileDatas)
                            {
                                if (presetFileName == item.Key)
                                {
                                    needRename = true;
                                }
                            }
                            if (needRename)
                            {
                                // The suffix counts up from 2 until unused. For file "gain" with
                                // keys "gain" and "gain (2)", it tries "gain (2)" (taken) and then
                                // "gain (3)", which is registered.
                                int count = 2;
                                var fileNameNew = presetFileName;
                                while (needRename)
                                {
                                    needRename = false;
                                    fileNameNew = string.Format("{0} ({1})", presetFileName, count);
                                    foreach (var item in PanatermManager.Instance.PresetParameterFileDatas)
                                    {
                                        if (fileNameNew == item.Key)
                                        {
                                            needRename = true;
                                        }
                                    }
                                    count++;
                                }
                                InsertParameterDatasToTop(fileNameNew, dummyParameters, productNo);
                            }
                            else
                            {
                                InsertParameterDatasToTop(presetFileName, dummyParameters, productNo);
                            }
                        }
                    }
                }

                // ローディング時間の計算
                var t2 = DateTime.Now - startTime;
                // Keeps the splash up for at least MinShowLoadSplashTime. A 120 ms load sleeps 500
                // - 120 = 380 ms; a load of 500 ms or more does not sleep.
                if (t2.TotalMilliseconds < MinShowLoadSplashTime) // なるべく操作感に慣れるために0.5秒くらいは開く
                    Thread.Sleep(MinShowLoadSplashTime - (int)t2.TotalMilliseconds);
            });

            // ローディングフォーム
            CurrentParentVm.CloseSplash();

            // Message priority: limit reached, then the loader's errorMessage, then a readable
            // file without preset entries. A successful file with favorites shows nothing, because
            // it has already become the current preset.
            if (readResult != FileLoadResult.Success)
            {
                if (isLimitOver)
                {
                    Application.Current.Dispatcher.Invoke(
                        new Func<MessageBoxResult>(
                            () => CurrentParentVm.ShowMessageDialog(Resources.MsgErrorMaxPresetParameterFile, MessageDialog.MessageTypes.Alert)));
                }
                else
                {
                    Application.Current.Dispatcher.Invoke(
                          new Func<MessageBoxResult>(
                              () => CurrentParentVm.ShowMessageDialog(errorMessage, MessageDialog.MessageTypes.Alert)));
                }
            }
            else if (!isEnablePrmPresetFile)
            {
                Application.Current.Dispatcher.Invoke(new Func<MessageBoxResult>(() => CurrentParentVm.ShowMessageDialog(Resources.MsgParameterPresetNotIncludedInFile, MessageDialog.MessageTypes.Alert)));
            }
        }

        /// <summary>
        /// プリセット読み込み処理
        /// <para>プリセット設定画面を開き、適用された場合は選択されたプリセットを設定します</para>
        /// </summary>
        private async void ExecuteReadParameterPresetSettingCommand()
        {
            // Opens the preset settings dialog and reads its result through the dialog view model
            // after ShowDialogWindow returns.
            ParameterPresetSettingDialogVm vm = new ParameterPresetSettingDialogVm();
            CurrentParentVm.ShowDialogWindow(vm);

            // An applied preset is saved as the page's selection, so the next Shown restores it.
            // The new preset is built behind a splash held for at least ApplyTime (1000 ms).
            if (vm.IsAppliedPreset)
            {
                PanatermManager.Instance.SelectedPresetParameterNameOnGainTuningPage = vm.SelectedPresetName;
                CurrentParentVm.ShowSplash(Resources.MsgApplying, null);
                await Task.Run(new Action(() =>
                {
                    // 見た目上なるべくスプラッシュを見せる
                    DateTime startTime = DateTime.Now;

                    // The dialog's parameters are copied into a new list, so the preset does not
                    // hold the dialog's collection.
                    var selectedPresetDatas = new List<Parameter>();
                    foreach (var item in vm.SelectedPresetParameters)
                    {
                        selectedPresetDatas.Add(item);
                    }
                    TargetPreset = new ParameterPreset(vm.SelectedPresetName, selectedPresetDatas);

                    // ローディング時間の計算
                    var t2 = DateTime.Now - startTime;
                    // Same minimum-display rule as the load splash, but with a one-second floor.
                    // An apply that takes 200 ms sleeps 800 ms.
                    if (t2.TotalMilliseconds < ApplyTime) // なるべく操作感に慣れるために1秒くらいは開く
                        Thread.Sleep(ApplyTime - (int)t2.TotalMilliseconds);
                }));
                CurrentParentVm.CloseSplash();
            }
            else if (!PanatermManager.Instance.PresetParameterDatas.ContainsKey(TargetPreset.PresetName))
            {
                // 何らかの理由でプリセットが消されていたので、デフォルトに戻す
                var selectedPresetDatas = PanatermManager.Instance.PresetParameterDefaultDatas.Values.FirstOrDefault() ?? new List<Parameter>();
                // The dialog was not applied, but the current preset's name is no longer in
                // PresetParameterDatas, so the page falls back to the first default preset, or to
                // an empty one.
                TargetPreset = new ParameterPreset(PanatermManager.Instance.PresetParameterDefaultDatas.Keys.FirstOrDefault() ?? string.Empty, selectedPresetDatas);
            }
        }

        /// <summary>
        /// PRMファイル読み込み処理
        /// </summary>
        private void ReadPresetParameterCommandExecute()
        {
            P7Log.Print(P7LogTypes.Normal, "プリセット読み込み開始");
            // ファイルの最大数を判定
            if (PanatermManager.Instance.PresetParameterFileDatas.Count >= MaxPresetFileDataCnt)
            {
                // The limit is checked before the file dialog opens, so the user is not asked for
                // a file that could not be registered. ReadParameterFile checks the limit again
                // after loading.
                CurrentParentVm.ShowMessageDialog(Resources.MsgErrorMaxPresetParameterFile, MessageDialog.MessageTypes.Alert);
                return;
            }

            // Starts with no initial path and the .prm7 filter. A cancelled or blank selection
            // returns without loading.
            string filePath = GetOpenFilePath(string.Empty, DataFileFilter);

            if (string.IsNullOrWhiteSpace(filePath))
            {
                return;
            }

            // Fire-and-forget: the end log entry below is written before the asynchronous load
            // completes.
            ReadParameterFile(filePath);
            P7Log.Print(P7LogTypes.Normal, "プリセット読み込み終了");
        }

        /// <summary>
        /// 読み込んだパラメータ群を先頭に挿入
        /// </summary>
        /// <param name="fileNameNew">新しいプリセットの名前</param>
        /// <param name="parameters">挿入するパラメータ群</param>
        /// <param name="productNo">製品型名</param>
        private void InsertParameterDatasToTop(string fileNameNew, List<Parameter> parameters, string productNo)
        {
            // The caller has already made the name unique, so adding it as a new key does not
            // collide. The new preset also becomes the page's current and remembered selection.
            PanatermManager.Instance.PresetParameterFileDatas.Add(fileNameNew, parameters);
            TargetPreset = new ParameterPreset(fileNameNew, parameters);
            PanatermManager.Instance.SelectedPresetParameterNameOnGainTuningPage = fileNameNew;
        }

        private async void ExecuteWriteEEPROMCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "EEPROM書き込み開始");

            // ローディングフォーム
            CurrentParentVm.ShowSplash(Resources.MsgWritingEeprom, null);
            // Connection polling for this amp is paused while the ROM write runs and resumed right
            // after the await, on both success and failure.
            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, false);

            var isError = await Task.Run(() =>
            {
                // 見た目上なるべくスプラッシュを見せる
                DateTime startTime = DateTime.Now;

                bool isSuccess = true;
                // The write mode depends on maker mode. A false return from WriteParameterToROMAll
                // is turned into isError after the await.
                if (!SelectedAmp.WriteParameterToROMAll(PanatermManager.Instance.IsMakerMode ? WriteMode.Maker_RomOnlyUserAndSystem : WriteMode.RomOnly))
                {
                    isSuccess = false;
                }

                // ローディング時間の計算
                var t2 = DateTime.Now - startTime;
                if (t2.TotalMilliseconds < MinShowLoadSplashTime) // なるべく操作感に慣れるために0.5秒くらいは開く
                    Thread.Sleep(MinShowLoadSplashTime - (int)t2.TotalMilliseconds);

                return !isSuccess;
            });

            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, true);

            // ローディングフォーム(閉じる)
            CurrentParentVm.CloseSplash();

            if (isError)
            {
                string name = string.Empty;
                string seriesName = SeriesInfo.Instance.GetSeriesName(SelectedAmp.ProductNo);
                if (string.IsNullOrEmpty(seriesName))
                {
                    seriesName = Resources.SeriesNameUnknown;
                }

                if (string.IsNullOrEmpty(this.SelectedAmp.NickName))
                {
                    SelectedAmp.NickName += Resources.NoNameSet;
                }

                // The error text names the drive as series(nickname), for example
                // "seriesName(nickName)". An unknown series or an empty nickname falls back to
                // resource strings.
                name += seriesName + "(" + SelectedAmp.NickName + ")";

                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                               string.Format(Resources.MsgErrorWriteEEPROM, name),
                                               Application.Current.MainWindow);
            }
            P7Log.Print(P7LogTypes.Normal, "ダイアログ:EEPROM書き込み終了");
        }

        private async void ExecuteConfigCommand()
        {
            CurrentParentVm.ShowSplash(Resources.MsgRunningConfigCommand, null);
            // Config is sent to every child of the amp while connection polling is paused. Polling
            // resumes after the await whatever the outcome.
            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, false);

            // Filled by each Reboot call. After the loop it holds the error type reported by the
            // last child, even if an earlier child was the one that failed.
            RebootErrorType rebootErrorType = RebootErrorType.Success;
            var isError = await Task.Run(() =>
            {
                // 見た目上なるべくスプラッシュを見せる
                DateTime startTime = DateTime.Now;

                bool isSuccess = true;
                // A failing child does not stop the loop, so every child gets the command and any
                // single failure marks the whole run as failed.
                foreach (var item in SelectedAmp.Childs)
                {
                    if (!SelectedAmp.Reboot(item, out rebootErrorType, A6Command.RebootMode.Config))
                    {
                        isSuccess = false;
                    }
                }
                // ローディング時間の計算
                var t2 = DateTime.Now - startTime;
                if (t2.TotalMilliseconds < MinShowLoadSplashTime) // なるべく操作感に慣れるために0.5秒くらいは開く
                    Thread.Sleep(MinShowLoadSplashTime - (int)t2.TotalMilliseconds);

                return !isSuccess;
            });

            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, true);

            // ローディングフォーム(閉じる)
            CurrentParentVm.CloseSplash();

            // One error dialog is shown for the amp's DisplayName, whichever child failed, using
            // the last reboot error type.
            if (isError)
            {
                ShowConfigOrSoftResetErrorMessageForSingleAmp(rebootErrorType, new List<string>() { this.SelectedAmp.DisplayName });
            }
        }

        private async void ExecuteSoftResetCommand()
        {
            // 周波数特性測定でサーボON中の場合はソフトリセットできない
            if (CurrentParentVm is A7PostAutoTuningPageVm)
            {
                // Under the post-auto-tuning parent, soft reset is blocked only when FFT servo is
                // on and the frequency-characteristic logging tab is active. Under the logging
                // parent, FFT servo on blocks it outright.
                if (a7PostAutoTuningPagePageVm.FrequencyGraph.IsFFTServoOn
                    && a7PostAutoTuningPagePageVm.CurrentLoggingTabType == PostAutoTuningLoggingTypes.FrequencyCharacteristic)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                   Resources.MsgErrorOnServoOnForFft,
                                                   Application.Current.MainWindow);
                    return;
                }
            }
            else if (loggingFrequencyCharacteristicPageVm.FrequencyGraph.IsFFTServoOn)
            {
                // Reaching this branch means the page was built with the logging-frequency parent,
                // so that field is the one that is set.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                               Resources.MsgErrorOnServoOnForFft,
                                               Application.Current.MainWindow);
                return;
            }

            // サーボONになっていたらダメ
            if (SelectedAmp.GetTrialRunServoOnOrFFTServoOnOrExternalServoOn())
            {
                // A second guard, independent of the parent: any trial-run, FFT or external
                // servo-on on the amp blocks the reset.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                               Resources.MsgErrorRunDisableOnServoOn,
                                               Application.Current.MainWindow);
                return;
            }

            // 実行確認
            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.Confirm,
                                               Resources.MsgConfirmRunReset,
                                               Application.Current.MainWindow) != MessageBoxResult.Yes)
            {
                return;
            }

            // Runs only after an explicit Yes. Each child is then soft-reset, with the same pause,
            // minimum splash and error handling as the Config command.
            CurrentParentVm.ShowSplash(Resources.MsgExecutingSoftResetCommand, null);
            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, false);

            RebootErrorType rebootErrorType = RebootErrorType.Success;
            var isError = await Task.Run(() =>
            {
                // 見た目上なるべくスプラッシュを見せる
                DateTime startTime = DateTime.Now;

                bool isSuccess = true;
                // As with Config, every child is attempted and the last child's error type is the
                // one reported.
                foreach (var item in SelectedAmp.Childs)
                {
                    if (!SelectedAmp.Reboot(item, out rebootErrorType, A6Command.RebootMode.SoftReset))
                    {
                        isSuccess = false;
                    }
                }

                // ローディング時間の計算
                var t2 = DateTime.Now - startTime;
                if (t2.TotalMilliseconds < MinShowLoadSplashTime) // なるべく操作感に慣れるために0.5秒くらいは開く
                    Thread.Sleep(MinShowLoadSplashTime - (int)t2.TotalMilliseconds);

                return !isSuccess;
            });

            PanatermManager.Instance.ChangeConnectionPolling(SelectedAmp, true);

            // ローディングフォーム(閉じる)
            CurrentParentVm.CloseSplash();

            if (isError)
            {
                ShowConfigOrSoftResetErrorMessageForSingleAmp(rebootErrorType, new List<string>() { this.SelectedAmp.DisplayName });
            }
        }

        #region プライベート

        /// <summary>
        /// Exactly one of these is expected to be set by the constructor. They are readonly, so the
        /// parent cannot change during the page's life.
        /// </summary>
        private readonly A7PostAutoTuningPageVm a7PostAutoTuningPagePageVm;
        private readonly LoggingFrequencyCharacteristicPageVm loggingFrequencyCharacteristicPageVm;

        /// <summary>
        /// Parameters whose drive write is in progress. Param_PropertyChanged adds and removes
        /// them, and ParameterPolling skips them, always under a lock on this list.
        /// </summary>
        private List<Parameter> changingParameterList = new List<Parameter>();
        private ParameterPreset targetPreset;
        private ServoAmp currentAmp;

        /// <summary>
        /// Upper bound on the number of entries in PresetParameterFileDatas. It is checked before
        /// the file dialog opens and again after a file loads.
        /// </summary>
        private const int MaxPresetFileDataCnt = 100;

        /// <summary>
        /// ローディング画面を最低でもこの秒数開く
        /// </summary>
        private const int MinShowLoadSplashTime = 500;

        /// <summary>
        /// 「適用」押下時の待機時間
        /// </summary>
        private const int ApplyTime = 1000;

        /// <summary>
        /// 全パラメータプリセットから除外するパラメータ種別
        /// </summary>
        private const int FixedParameterAssortment = 9;

        /// <summary>
        /// 非メーカーモード時に全パラメータプリセットに含めるパラメータ種別の上限
        /// </summary>
        private const int MaxUserParameterAssortment = 15;

        /// <summary>
        /// 全パラメータプリセットから除外するパラメータID
        /// </summary>
        private static readonly int[] ExcludedDefaultPresetParameterIds = { 14000, 5004000, 5012000, 5013000, 5014000 };

        /// <summary>
        /// ポーリング処理
        /// </summary>
        /// <param name="sender">イベントハンドラ</param>
        /// <param name="e">イベント発生時の引数</param>
        private void PollingMethod(object sender, PollingEventArgs e)
        {
            // Subscribed to the one-second tick. Any exception, including one from a missing amp
            // or device, is logged and the next tick simply tries again.
            try
            {
                // Looks the device up in EditDevices by SequenceNo, so the read goes to the
                // current instance with that sequence number. A device that is not found reaches
                // ParameterPolling as null.
                var targetDevice = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.SequenceNo == SelectedAmp.SequenceNo);
                // With no preset yet there is no id list, and the tick does nothing.
                var idList = this.TargetPreset?.GetTargetIdList();
                if (idList != null)
                {
                    ParameterPolling(targetDevice, idList);
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, "ポーリング処理エラー StackTrace:" + ex.StackTrace + "\nMessage:" + ex.Message);
            }
        }

        /// <summary>
        /// パラメータ監視処理
        /// </summary>
        /// <param name="targetDevice">アンプ</param>
        /// <param name="idList">監視対象のパラメータ群</param>
        private void ParameterPolling(ServoAmp targetDevice, List<int> idList)
        {
            // Reads all preset ids in one request, then pushes any changed values into the page
            // list and the first child's display and setting lists.
            try
            {
                // A false return is taken as a lost connection and only logged. The values shown
                // stay as they were until a later tick succeeds.
                if (targetDevice.ReadMultiParameters(idList.ToArray(), out var parameters))
                {
                    foreach (var targetId in idList)
                    {
                        // Each id is split into assortment and number and then recombined with
                        // GetId, so the received entry is matched by the same key the page list
                        // uses. Only top-level entries (ParentId < 0) are considered.
                        int tmpAssrotment = Parameter.GetAnssrotment(targetId);
                        int tmpNo = Parameter.GetNo(targetId);
                        var receiveParam = parameters.FirstOrDefault(p => p.Id == Parameter.GetId(tmpAssrotment, tmpNo) && p.ParentId < 0);
                        if (receiveParam != null)
                        {
                            var amp = targetDevice.Childs[0];

                            // The update is applied only when the parameter exists both in the
                            // page list and in the child's DisplayParameters. Ids present in only
                            // one of them are skipped.
                            Parameter targetParentParam = TargetParameters.FirstOrDefault(p => p.Assrotment == tmpAssrotment && p.No == tmpNo && p.ParentId < 0);
                            Parameter displayParam = amp.DisplayParameters.FirstOrDefault(p => p.Assrotment == tmpAssrotment && p.No == tmpNo && p.ParentId < 0);
                            long receiveValue = receiveParam.Value;

                            if (targetParentParam != null && displayParam != null)
                            {
                                // Writes happen only if either copy differs from the drive.
                                // Unchanged values cause no notifications.
                                if (displayParam.Value != receiveValue || targetParentParam.Value != receiveValue)
                                {
                                    // The lock on the parameter serialises polling updates to it.
                                    // The inner lock on changingParameterList matches the lock
                                    // Param_PropertyChanged uses when marking an edit.
                                    lock (targetParentParam) // 同じパラメータに操作を始められないようロック
                                    {
                                        lock (changingParameterList) // 値を同時に変更できないようにロック
                                        {
                                            // A value being written by the user is not overwritten
                                            // with an older drive value. continue leaves both lock
                                            // blocks and moves to the next id.
                                            if (changingParameterList.Contains(targetParentParam))
                                            {
                                                // 編集中は上書きしない
                                                continue;
                                            }
                                        }

                                        // Detaching the edit handler first stops this polled value
                                        // from being treated as a user edit and written back to
                                        // the drive.
                                        targetParentParam.ParameterValueChangeEventHandler -= Param_PropertyChanged;
                                        targetParentParam.Value = receiveValue;
                                        Parameter p1 = amp.DisplayParameters.Where(x => x.Id == targetParentParam.Id).FirstOrDefault();
                                        if (p1 != null)
                                        {
                                            p1.Value = receiveValue;
                                        }
                                        // The child's setting copy is updated as well, so later
                                        // list rebuilds start from the drive's current value.
                                        Parameter p2 = amp.SettingParameters.Where(x => x.Id == targetParentParam.Id).FirstOrDefault();
                                        if (p2 != null)
                                        {
                                            p2.Value = receiveValue;
                                        }

                                        // 画面上の編集中かの判断用に、ForceOnPropertyChanged で強制通知させる、Bindingなどではなくコードで判断用途のプロパティ
                                        Application.Current.Dispatcher.Invoke(() =>
                                        {
                                            targetParentParam.ForceOnPropertyChanged();
                                        });

                                        // Reattached only after the UI notification has run on the
                                        // dispatcher, so later user edits are written again.
                                        targetParentParam.ParameterValueChangeEventHandler += Param_PropertyChanged;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // アンプとの接続が切れている可能性がある
                    P7Log.Print(P7LogTypes.Abnormal, "通信遮断によるReadMultiParametersエラー");
                }
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, "パラメータデータの取得処理エラー StackTrace:" + ex.StackTrace + "\nMessage:" + ex.Message);
            }
        }

        /// <summary>
        /// パラメータ値変更に伴う処理
        /// </summary>
        /// <param name="param">パラメータデータ</param>
        private async void Param_PropertyChanged(Parameter param)
        {
            // The amp is captured once, so the whole write, read-back and resume of polling use
            // the same drive even if SelectedAmp changes during the await.
            var amp = SelectedAmp;

            // Connection polling is paused before the write. It is resumed on every exit: the
            // early return for a duplicate edit, and after the write. It is also resumed when amp
            // is offline, where nothing is written.
            PanatermManager.Instance.ChangeConnectionPolling(amp, false);
            if (param != null)
            {
                // A parameter already in the list has a write in flight. This change is dropped
                // after resuming polling; otherwise the parameter is marked busy until the removal
                // at the end.
                lock (changingParameterList)
                {
                    // 編集中のアイテムにロックをかける
                    if (changingParameterList.Contains(param))
                    {
                        PanatermManager.Instance.ChangeConnectionPolling(amp, true);
                        return; // ロック中はこれ以上先に進まない
                    }
                    // 編集中のアイテム
                    changingParameterList.Add(param);
                }

                // With no amp nothing is written, and the busy mark is still removed below.
                if (amp != null)
                {
                    // Writing needs both the amp and its first child online. Otherwise polling is
                    // resumed and an offline alert is shown, with no write.
                    if (amp.IsOnline  // アンプと接続しているかどうか
                        && amp.Childs[0].IsOnline) // モータと接続しているかどうか
                    {
                        // 値の書き換え
                        CurrentParentVm.ShowSplash(Resources.MsgParameterWriting, null);

                        bool writeResult = false;
                        bool isNeedReboot = false;
                        bool isNeedConfig = false;
                        // The RAM write and read-back run on a worker thread behind a splash of at
                        // least MinShowLoadSplashTime. The flags set here drive the dialogs after
                        // the await.
                        await Task.Run(() =>
                        {
                            // 見た目上なるべくスプラッシュを見せる
                            DateTime startTime = DateTime.Now;

                            // A failed write returns from the lambda at once, skipping the
                            // read-back, the reboot flags and the minimum splash wait.
                            writeResult = amp.WriteParameterToRAM(param.Assrotment, param.No, param.Value);
                            if (!writeResult)
                            {
                                Model.Logs.P7Log.Print(Model.Logs.P7LogTypes.Abnormal, "WriteSettingsでエラー");
                                return;
                            }
                            else
                            {
                                // The value read back from the drive replaces the entered one, so
                                // if the drive reports a different value the page shows the
                                // drive's. If the read-back fails, the entered value stays.
                                if (amp.ReadParameter(param.Assrotment, param.No, out var value))
                                {
                                    // The handler is detached around the assignment so that
                                    // storing the read-back value does not start another write.
                                    param.ParameterValueChangeEventHandler -= this.Param_PropertyChanged;
                                    param.Value = value;
                                    param.ParameterValueChangeEventHandler += this.Param_PropertyChanged;

                                    Parameter displayParam = amp.Childs[0].DisplayParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                                    if (displayParam != null)
                                    {
                                        displayParam.Value = param.Value;
                                    }
                                    Parameter settingParam = amp.Childs[0].SettingParameters.Where(x => x.Id == param.Id).FirstOrDefault();
                                    if (settingParam != null)
                                    {
                                        settingParam.Value = param.Value;
                                    }
                                }
                                // 注意ポップアップ
                                isNeedReboot = param.RebootAttribute == RebootAttribute.Reset;
                                // The reboot attribute decides the follow-up prompt: Reset asks
                                // for a restart and Config asks for the Config command. Both apply
                                // only after a successful write.
                                isNeedConfig = param.RebootAttribute == RebootAttribute.Config;
                            }

                            // ローディング時間の計算
                            var t2 = DateTime.Now - startTime;
                            if (t2.TotalMilliseconds < MinShowLoadSplashTime) // なるべく操作感に慣れるために0.5秒くらいは開く
                                Thread.Sleep(MinShowLoadSplashTime - (int)t2.TotalMilliseconds);
                        });

                        // ParameterValueChangedの影響を回収できていないと、ParameterValueChanged発火→値変更→ParameterValueChangedが発火
                        // という無限ループが起きるので注意
                        if (CurrentParentVm is IParameterChanged paramChanged)
                        {
                            paramChanged.ParameterValueChanged();
                        }

                        // Polling is resumed before the splash closes and before any dialog opens,
                        // so a dialog left open does not keep polling paused.
                        PanatermManager.Instance.ChangeConnectionPolling(amp, true);

                        // ローディングフォーム(閉じる)
                        CurrentParentVm.CloseSplash();

                        // Forces a UI refresh even when the read-back equals the entered value,
                        // matching what the polling path does.
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            param.ForceOnPropertyChanged();
                        });

                        // A failed write shows only the RAM-write error. The Config and reset
                        // prompts are considered only on success, and both can appear for one
                        // edit.
                        if (!writeResult)
                        {
                            Application.Current.Dispatcher.Invoke(() =>
                            {
                                // エラーポップアップ
                                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                               Resources.MsgErrorWriteRam,
                                                               Application.Current.MainWindow);

                            });
                        }
                        else
                        {
                            if (isNeedConfig)
                            {
                                Application.Current.Dispatcher.Invoke(() =>
                                {
                                    // Config実行を促す
                                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                      Resources.MsgInfoPressConfigButtonAfterEeprom,
                                                      Application.Current.MainWindow);
                                });
                            }
                            if (isNeedReboot)
                            {
                                // The reset prompt text depends on IsA6 of the current
                                // SelectedAmp, which is read here rather than from the captured
                                // amp.
                                string msg = SelectedAmp.IsA6 ? Resources.MsgAmpRebootAfterEeprom : Resources.MsgInfoPressResetButtonAfterEeprom;

                                Application.Current.Dispatcher.Invoke(() =>
                                {
                                    // 再起動(リセット)を促す
                                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                      msg,
                                                      Application.Current.MainWindow);

                                });
                            }
                        }
                    }
                    else // ドライバとオフライン時はRAM書き込みしない
                    {
                        PanatermManager.Instance.ChangeConnectionPolling(amp, true);
                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert,
                                                           Resources.MsgErrorWriteByOffline,
                                                           Application.Current.MainWindow);
                        }));
                    }
                }

                // Runs after every non-null path except the duplicate-edit return, releasing the
                // parameter so polling updates it again.
                lock (changingParameterList)
                {
                    // 編集していたアイテムをリストから抹消
                    changingParameterList.Remove(param);
                }
            }
        }

        /// <summary>
        /// 引数のドライバから画面に保持するパラメータリストを更新する
        /// </summary>
        /// <param name="amp">対象のドライバ</param>
        private void UpdateTargetParameters(ServoAmp amp)
        {
            // Needs both an amp and a preset. While either is null, the existing list and its
            // subscriptions are left as they are.
            if (amp == null || TargetPreset == null)
            {
                return;
            }
            foreach (var item in this.TargetParameters)
            {
                item.ParameterValueChangeEventHandler -= Param_PropertyChanged;
            }

            // A new collection instance is assigned rather than clearing the old one, and the
            // property change at the end tells bindings to switch to it.
            this.TargetParameters = new ObservableCollection<Parameter>();
            // A setting parameter is included when some preset entry matches it on Id, Name, Unit
            // and InputType together. The result follows the order of the child's
            // SettingParameters, not the preset order.
            foreach (var item in amp.Childs[0].SettingParameters.Where(p => this.TargetPreset.TargetParameters.Count(t => t.Id == p.Id
                                                                                                                               && t.Name == p.Name
                                                                                                                               && t.Unit == p.Unit
                                                                                                                               && t.InputType == p.InputType) > 0))
            {
                // Each match is wrapped in a new Parameter instance. Edit subscriptions attach to
                // these page-owned objects, and polling later finds them by assortment and number.
                this.TargetParameters.Add(new Parameter(item, false, true));
            }

            // Handlers are attached only after the list is complete, so building the list raises
            // no edits.
            foreach (var item in this.TargetParameters)
            {
                item.ParameterValueChangeEventHandler += Param_PropertyChanged;
            }

            OnPropertyChanged(() => this.TargetParameters);
        }

        /// <summary>
        /// パラメータプリセットのリスト(お気に入り/全パラメータ)を作り直す
        /// </summary>
        private void ResetPresetList()
        {
            // Both preset dictionaries are cleared before being refilled, so Add never meets an
            // existing key, and each Shown starts from current device data.
            string parameterPresetFavariteDatasTitle = Resources.PresetParameterFavariteDatasTitle;
            PanatermManager.Instance.PresetParameterFavariteDatas.Clear();

            // お気に入り登録されているパラメータを抽出
            var favoriteParameters = new List<Parameter>();
            // Favorites are collected across every edited device, not only the selected one. A
            // parameter equal to one already collected is added once.
            foreach (var item in PanatermManager.Instance.EditDevices)
            {
                foreach (var p in item.Parameters)
                {
                    // Membership in the user favorites is tested with Equals against each stored
                    // entry, and the same Equals test is used to skip duplicates.
                    if (PanatermManager.Instance.FavoriteUserParameterIds.Where(x => x.Equals(p)).Count() != 0)
                    {
                        if (favoriteParameters.Where(x => x.Equals(p)).Count() == 0)
                        {
                            favoriteParameters.Add(p);
                        }
                    }
                    if (PanatermManager.Instance.IsMakerMode)
                    {
                        // In maker mode, system favorites are also added. Their duplicate check
                        // uses Id and Name rather than Equals.
                        if (!favoriteParameters.Any(x => x.Id == p.Id && x.Name == p.Name) && PanatermManager.Instance.FavoriteSystemParameterIds.Any(x => x.Equals(p)))
                        {
                            favoriteParameters.Add(p);
                        }
                    }
                }
            }
            // Ascending by Id, so the favorites preset lists parameters in id order regardless of
            // device order.
            favoriteParameters.Sort((a, b) => a.Id - b.Id);

            // 全パラメータ
            PanatermManager.Instance.PresetParameterDefaultDatas.Clear();
            // The all-parameters preset is built only from the selected device's first child. With
            // nothing selected, the default dictionary stays empty.
            var selectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected == true).FirstOrDefault();

            if (selectedAmp != null)
            {
                List<Parameter> allParameters;
                if (PanatermManager.Instance.IsMakerMode)
                {
                    // Maker mode drops parameters with the manufacturer-use name, entries whose
                    // FromBit is not -1, and the excluded assortment. Every other assortment is
                    // kept.
                    allParameters = selectedAmp.Childs[0].SettingParameters.Where(x => x.Name != Resources.ForManufacturerUse && x.FromBit == -1 && x.Assrotment != FixedParameterAssortment).ToList();
                }
                else
                {
                    // Outside maker mode the same filters apply, and in addition assortments above
                    // MaxUserParameterAssortment are dropped.
                    allParameters = selectedAmp.Childs[0].SettingParameters.Where(x => x.Name != Resources.ForManufacturerUse && x.FromBit == -1 && x.Assrotment <= MaxUserParameterAssortment && x.Assrotment != FixedParameterAssortment).ToList();
                }

                // 除外対象のパラメータを取り除く
                IEnumerable<Parameter> excludedParameters = allParameters.Where(x => ExcludedDefaultPresetParameterIds.Contains(x.Id));
                // Parameters whose Id appears in ExcludedDefaultPresetParameterIds are removed
                // from the all-parameters list.
                allParameters = allParameters.Except(excludedParameters).ToList();


                // With no selected drive the default preset stays empty. Shown then falls back to
                // an empty name and an empty parameter list.
                PanatermManager.Instance.PresetParameterDefaultDatas.Add(Resources.AllParameters, allParameters);
            }

            // The favorites preset is always registered, even when empty, so it is present on
            // every Shown.
            PanatermManager.Instance.PresetParameterFavariteDatas.Add(parameterPresetFavariteDatasTitle, favoriteParameters);
        }
        #endregion


    }
    #endregion
}
