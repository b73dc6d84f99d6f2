/*
 * Handles the File menu's open, overwrite-save and save-as commands, plus amp context-menu and
 * function-ribbon commands, all in the main window view model. Opening a project runs a chain of
 * guards, then loads the file with two loaders and converts the older format if needed. It
 * rebuilds the amps and setting page on a worker task, marshalling UI-bound work to the
 * dispatcher, and reports problems once the splash closes. Both save paths may first offer to read
 * parameters from online amps. The shared flag readParameterDailogResult suppresses that offer
 * after one successful read and is cleared each time a project is opened. selectedFilePath decides
 * whether overwrite-save can write directly or must fall back to save-as.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using Microsoft.Win32;
using SampleProject.Model.Device;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.ProjectFile;
using SampleProject.Types;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.AmpConnect;
using SampleProject.ViewModel.DeviceInformation;
using SampleProject.ViewModel.DeviceTreeSetting;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.ViewModel.SettingCommon;
using SolveRex;
using SampleProject.UserControls.Pt7DeviceTree;

namespace SampleProject.ViewModel
{
    public partial class MainWindowVm : WindowVmBase
    {
        /// <summary>
        /// Declared async void so it can await the loading task from a command handler. Everything
        /// before the Task.Run and everything after the await runs on the calling thread, and the
        /// code inside the task marshals its UI-bound parts through the dispatcher.
        /// </summary>
        private async void OpenFileCommandExcute()
        {
            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:開く開始");

            //測定中時は、処理させない。
            if (this.IsMeasuring())
            {
                // Opening is refused while a measurement is running, before any project state is
                // touched.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgCannotMeasuring);
                return;
            }

            //案件ファイルが修正されているか
            if (!this.CanCloseProject())
            {
                // Each of these guards returns false to abort, so the open stops without clearing
                // anything if the user backs out of closing or saving the current project.
                return;
            }

            //編集したプロジェクトファイルを保存しているか
            if (!this.ConfirmSaveProjectFile())
            {
                return;
            }

            //モニタリング画面を閉じる前の処理を行う
            if (CurrentPageVm?.Closing(CloseReason.RemoveDevice) == true)
            {
                // A true return from Closing means the current page vetoed closing, so the open is
                // abandoned here.
                return;
            }

            if (CurrentPageVm is MonitorPageVm monitorPageVm)
            {
                monitorPageVm.CloseForceOutDialog();
            }

            //図面お気に入りの解除処理を行う
            this.ClearFavoriteParameter();

            //アンプツリー情報を消去する
            this.DeleteDeviceTreeAndPage();

            //開くダイアログを開く
            var filePath = this.GetOpenFilePath(string.Empty, ProjectFileFilter);

            // Favorites and the device tree are cleared before the file dialog appears, so a
            // cancel here does not restore them. An empty string from GetOpenFilePath is treated
            // as cancel.
            if (filePath == string.Empty)
            {
                P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:開く終了(ファイル未選択・キャンセル)");
                return;
            }

            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:開く(ファイルパス" + filePath + ")");

            var projectFileInfo = new ProjectFile();

            // Load's bool result is used as a success flag, whatever the variable names suggest.
            // The same path is handed to both loaders.
            var newFileNotExist = projectFileInfo.Load(filePath);

            var projectInfo = new ProjectInfo();
            var oldFileNotExist = projectInfo.Load(filePath);

            // Only when both loaders return false is the file reported unreadable. If the
            // ProjectFile load fails but the ProjectInfo load succeeds, the older structure is
            // converted below.
            if ((!newFileNotExist) && (!oldFileNotExist))
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgProjectFileReadFailure);
                P7Log.Print(P7LogTypes.Abnormal, "ファイルメニュー:開く終了(プロジェクトファイルロード失敗)");
                return;
            }

            if (!newFileNotExist)
            {
                projectFileInfo = this.ConvertToNewProjectFile(projectInfo);
            }

            // A file that parsed but yields no devices is rejected with the same read-failure
            // message, and selectedFilePath is left unchanged.
            if (projectFileInfo.DeviceData.Count == 0)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgProjectFileReadFailure);
                P7Log.Print(P7LogTypes.Abnormal, "ファイルメニュー:開く終了(プロジェクトファイルロード失敗)");
                return;
            }

            this.selectedFilePath = filePath;

            this.ShowSplash(Properties.Resources.MsgProjectFileReading, null);

            // noDbAmps and notSelectedAmp are filled inside the worker and dispatcher closures and
            // read again after the await.
            var noDbAmps = new List<ServoAmp>();

            string notSelectedAmp=string.Empty;

            await Task.Run(() =>
            {
                var startTime = DateTime.Now;

                // Dispatcher.Invoke is synchronous, so the worker thread blocks until this block
                // has created every amp on the UI thread.
                Application.Current.Dispatcher.Invoke((new Action(() =>
                {
                    PanatermManager.Instance.WaveGraphicParameters = projectFileInfo.WaveGraphicParameters;

                    foreach (var deviceInfo in projectFileInfo.DeviceData)
                    {
                        ServoAmp amp;
                        // The first pass only collects amps whose product number has no parameter
                        // database. It picks the amp class from the fourth character of the
                        // product number, and these temporary amps are never added to EditDevices.
                        if (deviceInfo.ProductNo[3] == 'L')
                        {
                            amp = new A6ServoAmp(null);
                        }
                        else
                        {
                            amp = new A7ServoAmp(null);
                        }

                        if (PanatermManager.Instance.GetParameterDB(deviceInfo.ProductNo) == null)
                        {
                            amp.UpdateByProjectFile(deviceInfo);
                            noDbAmps.Add(amp);
                        }
                    }

                    if (noDbAmps.Count > 0)
                    {
                        var dlg = new SeriesDefineUnknownAmpConnectDialogVm(noDbAmps);
                        ShowDialogWindow(dlg);
                        // The dialog can replace the list, so the error message shown after
                        // loading reflects whatever the dialog leaves in NoDbAmps.
                        noDbAmps = dlg.NoDbAmps;
                    }

                    foreach (var deviceInfo in projectFileInfo.DeviceData)
                    {
                        ServoAmp amp;
                        // The second pass builds the amps that are actually kept. Here the class
                        // is chosen through SeriesInfo rather than the product-number character
                        // used above.
                        if (SeriesInfo.Instance.IsA6(deviceInfo.ProductNo))
                        {
                            amp = new A6ServoAmp(null);
                        }
                        else
                        {
                            amp = new A7ServoAmp(null);
                        }

                        amp.UpdateByProjectFile(deviceInfo);
                        if (amp.Parameters == null || amp.Parameters.Count == 0)
                        {
                            // An amp whose project entry produced no parameters is skipped
                            // entirely: it gets no tree state, no ParameterDatas entry and no
                            // motor-type warning.
                            continue;
                        }

                        this.SetDeviceTreeState(amp);
                        if (!amp.IsMotorTypeSelected)
                        {
                            // Each amp without a selected motor type adds its DisplayPIN plus a
                            // newline, building the list shown in a single message after loading.
                            notSelectedAmp += amp.DisplayPIN + Environment.NewLine;
                        }
                        PanatermManager.Instance.EditDevices.Add(amp);
                        PanatermManager.Instance.ParameterDatas[amp.DisplayName] = amp.Childs[0].DisplayParameters; // its column, as the online paths add one (the offline amp is not read)
                        PropertyChangedOnDeviceTree();
                    }
                })));

                PropertyChangedOnDeviceTree();

                // This return leaves only the worker lambda. The splash is still closed, the
                // messages are still shown and the backup snapshot is still taken afterwards.
                if (PanatermManager.Instance.EditDevices.Count == 0)
                {
                    return;
                }

                // A fresh setting page is created for every open, carrying the out-of-range enable
                // flags and compatibility mode stored in the file.
                this.settingPageVm = new SettingPageVm { Connected = this.Connected };
                this.settingPageVm.SetParamEnableOutOfRange(projectFileInfo.UserParamEnableOutOfRange, projectFileInfo.SystemParamEnableOutOfRange);
                this.settingPageVm.IsA6CompatibleMode = projectFileInfo.IsA6CompatibleMode;
                this.settingPageVm.InitParamterGridVisibility();

                this.ReleaseVmInstance();

                if (CurrentPageVm != null)
                {
                    // The previous page is closed with Succession, not RemoveDevice, before the
                    // user-parameter tab is selected.
                    CurrentPageVm.Closing(CloseReason.Succession);
                    CurrentPageVm = null;
                }

                CurrentTabType = PageTypes.UserParameter;
                // The three favorite lists are always emptied, then refilled only from the lists
                // present in the file. A missing (null) list leaves that category empty.
                PanatermManager.Instance.FavoriteUserParameterIds.Clear();
                PanatermManager.Instance.FavoriteSystemParameterIds.Clear();
                PanatermManager.Instance.FavoriteObjectIds.Clear();

                if (projectFileInfo.FavoriteUserParameterIds != null)
                {
                    PanatermManager.Instance.FavoriteUserParameterIds.AddRange(projectFileInfo.FavoriteUserParameterIds.Select(x => x.Id));
                }

                if (projectFileInfo.FavoriteSystemParameterIds != null)
                {

                    PanatermManager.Instance.FavoriteSystemParameterIds.AddRange(projectFileInfo.FavoriteSystemParameterIds.Select(x => x.Id));
                }
                if (projectFileInfo.FavoriteObjectIds != null)
                {
                    PanatermManager.Instance.FavoriteObjectIds.AddRange(projectFileInfo.FavoriteObjectIds.Select(x => x.Id));
                }

                this.ExecuteTabClickCommand(this.CurrentTabType);

                Application.Current.Dispatcher.Invoke((new Action(() =>
                {
                    // Selection is rebuilt from the IsSelected flags that UpdateByProjectFile set
                    // on the tree items, which is why it runs after the devices were added.
                    var selectedItems = new List<IDeviceTreeItem>();
                    foreach (var deviceTreeItem in this.DeviceList)
                    {
                        if(deviceTreeItem.IsSelected)
                        {
                            selectedItems.Add(deviceTreeItem);
                        }
                    }
                    this.SelectedDeviceItems = selectedItems;
                })));

                //存在しない回転/リニアモータのパラメータデータベースは空情報を使用して制御をする。
                PanatermManager.Instance.EditDevices.ForEach(device =>
                {
                    // Runs for every edit device, including those that have a database, after the
                    // UI-bound setup has finished.
                    device.UpdateLinearAmpMotorTypeForOffline();
                });

                var timeSpan = DateTime.Now - startTime;

                // Keeps the splash visible for at least MinShowLoadSplashTime. For example, if
                // that were 1000 and loading took 300 ms, the worker would sleep 700 ms. The sleep
                // is on the pool thread, so the UI stays responsive.
                if (timeSpan.TotalMilliseconds < MinShowLoadSplashTime)
                {
                    Thread.Sleep(MinShowLoadSplashTime - (int)timeSpan.TotalMilliseconds);
                }
            });
            // After the await, execution is back on the UI thread, so the splash is closed and the
            // dialogs below are shown only once loading is complete.
            this.CloseSplash();

            if (noDbAmps.Count > 0)
            {
                var errorMessage = this.CreateErrorMessageOtherAmpCount(Properties.Resources.MsgErrorNotExistSeriesDb, noDbAmps.Select(x => x.ProductNo).ToList());
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, errorMessage);
            }

            if (notSelectedAmp!=string.Empty)
            {
                var msg = string.Format(Properties.Resources.MsgMotorTypeNotSelected, notSelectedAmp);
                var title = Properties.Resources.TitleMotorTypeSelect;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, msg,Application.Current.MainWindow, MessageDialog.DefaultButton.Button1, title);
            }

            // The snapshot is taken from the freshly loaded state. Clearing
            // readParameterDailogResult makes the next save ask again whether to read parameters
            // from online amps.
            this.backupProjectFile = this.CreateProjectFile();
            this.readParameterDailogResult = false;

            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:開く終了(プロジェクトファイルロード成功)");
        }

        /// <summary>
        /// Builds a ProjectFile from the older ProjectInfo by copying its header fields. DeviceData
        /// is only created when the old data has a device list; otherwise it keeps whatever default
        /// ProjectFile gives it.
        /// </summary>
        private ProjectFile ConvertToNewProjectFile(ProjectInfo old)
        {
            var projectFile = new ProjectFile();
            projectFile.FileVersion = old.FileVersion;
            projectFile.ToolVersion = old.ToolVersion;
            projectFile.MakerMode = old.MakerMode;
            projectFile.WaveGraphicParameters = old.WaveGraphicParameters;

            if (old.DeviceData != null)
            {
                projectFile.DeviceData = new List<ProjectFileDeviceInfo>();

                foreach (var deviceInfo in old.DeviceData)
                {
                    // Each top-level device is converted recursively, so nested children keep
                    // their tree shape.
                    projectFile.DeviceData.Add(this.ConvertToNewDeviceInfo(deviceInfo));
                }
            }

            return projectFile;
        }

        /// <summary>
        /// Copies each field shared by the two device formats. The fields the old format lacks get
        /// a new ServoAmpVersionInfo and a four-element WarningFlg array of zeros.
        /// </summary>
        private ProjectFileDeviceInfo ConvertToNewDeviceInfo(DeviceInfo old)
        {
            var projectFileDeviceInfo = new ProjectFileDeviceInfo();
            projectFileDeviceInfo.AlarmAndWarnings = old.AlarmAndWarnings;
            projectFileDeviceInfo.ConnectionType = old.ConnectionType;
            projectFileDeviceInfo.CPU1Revision = old.CPU1Revision;
            projectFileDeviceInfo.CPU1Version = old.CPU1Version;
            projectFileDeviceInfo.CPU2Version = old.CPU2Version;
            projectFileDeviceInfo.CurrentWarning = old.CurrentWarning;
            projectFileDeviceInfo.IsExpanded = old.IsExpanded;
            projectFileDeviceInfo.IsSelected = old.IsSelected;
            projectFileDeviceInfo.NickName = old.NickName;
            projectFileDeviceInfo.Parameters = old.Parameters;
            projectFileDeviceInfo.ProductNo = old.ProductNo;
            projectFileDeviceInfo.SequenceNo = old.SequenceNo;
            projectFileDeviceInfo.SerialNo = old.SerialNo;
            projectFileDeviceInfo.SeriesName = old.SeriesName;
            projectFileDeviceInfo.SimultaneousAlarms = old.SimultaneousAlarms;
            projectFileDeviceInfo.WaveGraphicParameter = old.WaveGraphicParameter;
            projectFileDeviceInfo.AmpVersionInfo = new ServoAmpVersionInfo();
            projectFileDeviceInfo.WarningFlg = new int[4];

            if (old.Children != null)
            {
                projectFileDeviceInfo.Children = new List<ProjectFileDeviceInfo>();

                foreach (var deviceInfo in old.Children)
                {
                    // Recursion mirrors the child hierarchy. A null Children list stays null
                    // instead of becoming an empty list.
                    projectFileDeviceInfo.Children.Add(this.ConvertToNewDeviceInfo(deviceInfo));
                }
            }

            return projectFileDeviceInfo;
        }

        /// <summary>
        /// A bool command parameter of true forces the save and skips the read-parameters prompt;
        /// any other parameter, including null, counts as false.
        /// </summary>
        private void ExecuteSaveFileCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:上書き保存開始");

            bool isForceOverwriteSave = obj is bool ? (bool)obj : false;

            if (this.selectedFilePath == string.Empty)
            {
                P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:上書き保存(プロジェクトファイルが存在しないため名前を付けて保存処理で代行)");

                // With no file chosen yet, the overwrite is handed to save-as along with the force
                // flag, so the user picks a path there.
                ExecuteSaveFileAsCommand(isForceOverwriteSave);

                P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:上書き保存終了");
                return;
            }

            if (!isForceOverwriteSave)
            {
                // The prompt appears at most until one read succeeds, because
                // readParameterDailogResult then stays true until the next open. Answering No
                // saves without reading, while cancelling the read dialog aborts the save.
                if (PanatermManager.Instance.EditDevices.Any(x => !x.IsOfflineMode))    // オフライン機器なし：確認を行わない および パラメータ読み込みダイアログ表示無視
                {
                    if (!this.readParameterDailogResult)
                    {
                        if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Properties.Resources.MsgConfirmReadParameters) == MessageBoxResult.Yes)
                        {
                            var vm = new ParameterReadDialogVm();
                            ShowDialogWindow(vm);

                            if (!vm.DialogResult)
                            {
                                return;
                            }
                            else
                            {
                                this.readParameterDailogResult = vm.DialogResult;
                            }
                        }
                    }
                }
            }

            this.SaveProjectFile(this.selectedFilePath);

            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:上書き保存終了");
        }

        private bool CanExecuteSaveFileCommand(object obj)
        {
            // Both save commands are disabled while no devices are being edited.
            if (PanatermManager.Instance.EditDevices.Count == 0)
            {
                return false;
            }

            return true;
        }

        private void ExecuteSaveFileAsCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:名前を付けて保存開始");

            // Save-as is refused while any device is force-outputting, before any dialog is
            // opened.
            if (PanatermManager.Instance.IsExistForceOutputingDevice())
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgCannotFileMenuForceOutput);
                P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:開く中止（強制出力中）");
                return;
            }

            if (CurrentPageVm is MonitorPageVm monitorPageVm)
            {
                monitorPageVm.CloseForceOutDialog();
            }

            // The dialog-and-save steps are wrapped in a lambda so the read-parameters branch and
            // the normal path can share them.
            Action afterReadProcess = () =>
            {
                var saveFileName = Properties.Resources.ProjectFileSaveAsName;

                SaveFileDialog dlg = new SaveFileDialog
                {
                    Filter = ProjectFileFilter,
                    FileName = saveFileName,
                };

                var isSelectedFile = dlg.ShowDialog();

                if (isSelectedFile == false)
                {
                    P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:名前を付けて保存終了(ファイル名未指定・キャンセル)");
                    return;
                }

                // The chosen name is rebuilt from its full directory path and file name. Any
                // difference from the dialog's string, or a length beyond MaxPathLength, is
                // rejected with the path-too-long message and nothing is written.
                var fullPath = Path.GetFullPath(Path.GetDirectoryName(dlg.FileName));
                var filename = Path.GetFileName(dlg.FileName);

                var canUsePath = Path.Combine(fullPath, filename);

                if (canUsePath.Length > MaxPathLength || canUsePath != dlg.FileName)
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgErrorCannotSaveForFilePathTooLong);
                    return;
                }

                this.SaveProjectFile(dlg.FileName);

                P7Log.Print(P7LogTypes.Normal, "ファイルメニュー:名前を付けて保存終了(保存成功)");
            };

            var isForceOverwriteSave = obj is bool ? (bool)obj : false;
            // The same read-parameters prompt as in overwrite-save. A bool true parameter skips
            // it, and a cancelled read dialog ends the command without asking for a file name.
            if (!isForceOverwriteSave)
{
                if (PanatermManager.Instance.EditDevices.Any(x => !x.IsOfflineMode))    // オフライン機器なし：確認を行わない および パラメータ読み込みダイアログ表示無視
                {
                    if (!this.readParameterDailogResult)
                    {
                        if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Properties.Resources.MsgConfirmReadParameters) == MessageBoxResult.Yes)
                        {
                            var vm = new ParameterReadDialogVm();
                            ShowDialogWindow(vm);

                            if (!vm.DialogResult)
                            {
                                return;
                            }
                            else
                            {
                                this.readParameterDailogResult = vm.DialogResult;
                                // The return after the save keeps afterReadProcess from running a
                                // second time at the end.
                                afterReadProcess();
                                return;
                            }
                        }
                    }
                }
            }

            // Reached when saving is forced, when all devices are offline, when a read already
            // succeeded, or when the user declined the read.
            afterReadProcess();
        }

        private bool CanExecuteSaveFileAsCommand(object obj)
        {
            if (PanatermManager.Instance.EditDevices.Count == 0)
            {
                return false;
            }

            return true;
        }

        #region 右クリックコンテキストメニュー

        /// <summary>
        /// 前面パネル点灯、アンプ内蔵を実行する。
        /// </summary>
        /// <param name="parameter">アンプの情報が渡される。</param>
        private void ExecuteContextViewPanelCommand(object parameter)
        {
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:前面パネル点灯開始");


            // The command parameter must be a ServoAmp. Anything else, including null, is only
            // logged.
            var amp = parameter as ServoAmp;
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "コンテキストメニュー:前面パネル点灯終了(引数の型が不一致)");
                return;
            }

            if (!amp.IsOnline)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgViewPanelFailureOffline);
                P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:前面パネル点灯終了(アンプオフライン)");
                return;
            }

            //前面パネル点灯を行う
            string message;
            // DoAmpEmbeded's bool result selects the success or error message, and either one is
            // shown to the user.
            if (amp.DoAmpEmbeded())
            {
                message = Properties.Resources.MsgViewPanelSuccess;
            }
            else
            {
                message = Properties.Resources.MsgViewPanelError;
            }

            MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, message);

            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:前面パネル点灯終了");
        }

        /// <summary>
        /// 名前設定を実行する。
        /// </summary>
        /// <param name="parameter"></param>
        private void ExecuteContextChangeNameCommand(object parameter)
        {
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:名前設定開始");

            var amp = parameter as ServoAmp;
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "コンテキストメニュー:名前設定終了(引数の型が不一致)");
                return;
            }

            // The nickname dialog is modal, and HasChangedNickName decides whether anything is
            // updated afterwards.
            var dlg = new SettingNickNameDialogVm(amp);
            this.ShowDialogWindow(dlg);

            if (dlg.HasChangedNickName)
            {
                // The new name is written to the first selected parent-type item in
                // SelectedDeviceItems, not set through the parameter. If no such item exists, the
                // change is logged and no page is refreshed.
                var selectDevice = this.SelectedDeviceItems.Where(d => d.IsSelected).Where(a=>a.DeviceTreeItemTypes == DeviceTreeItemTypes.Parent).FirstOrDefault();
                if(selectDevice == null)
                {
                    P7Log.Print(P7LogTypes.Abnormal, "ニックネーム設定対象のアンプが見つからなかった");
                    return;
                }

                selectDevice.NickName = dlg.NickName;

                // Favorites are saved before the grids are rebuilt, which only happens if a
                // setting page exists.
                this.settingPageVm?.SaveAllFavorite();

                //上部パラメータ画面の名称を更新する。
                if (this.FunctionType == FunctionTypes.ParameterSetting)
                {
                    // Only the grid of the setting sub-page currently shown is rebuilt so it shows
                    // the new name. Other page types are updated through their own members below.
                    if (this.settingPageVm.CurrentPageVm is UserParameterSettingPageVm)
                    {
                        ((UserParameterSettingPageVm)this.settingPageVm.CurrentPageVm).InitParameterDataGridItems();
                    }
                    else if (this.settingPageVm.CurrentPageVm is SystemParameterSettingPageVm)
                    {
                        ((SystemParameterSettingPageVm)this.settingPageVm.CurrentPageVm).InitParameterDataGridItems();
                    }
                    else if (this.settingPageVm.CurrentPageVm is EtherCATObjectSettingPageVm)
                    {
                        ((EtherCATObjectSettingPageVm)this.settingPageVm.CurrentPageVm).InitParameterDataGridItems();
                    }
                }
                else if (this.CurrentPageVm is DeviceInfoPageVm)
                {
                    ((DeviceInfoPageVm)this.CurrentPageVm).NickName = dlg.NickName;
                }
                else if (this.CurrentPageVm is MonitorPageVm)
                {
                    ((MonitorPageVm)this.CurrentPageVm).UpdateOnChangeName((ServoAmp)selectDevice);
                }
            }

            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:名前設定終了");
        }

        #endregion

        #region コマンド：機能一覧
        private void ExecuteShowDeviceInfoPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:機器情報開始");

            // Invoking the command while device info is already shown reassigns FunctionType from
            // the functionType field and leaves without opening a page.
            if (this.FunctionType == FunctionTypes.DeviceInfo)
            {
                this.FunctionType = this.functionType;
                return;
            }

            // The target is the first selected tree item that has children. The as-cast yields
            // null if that item is not a ServoAmp, and the page is still created with it.
            var device = this.DeviceList.Where(x => x.HasChildrenItem && x.IsSelected).FirstOrDefault() as ServoAmp;

            //閉じた時のモードを設定
            if (this.ShowFunctionPage(new DeviceInfoPageVm(device)))
            {
                // FunctionType switches to DeviceInfo only when ShowFunctionPage reports success.
                // Shown is called on CurrentPageVm in both cases.
                this.FunctionType = FunctionTypes.DeviceInfo;
            }
            else
            {
                this.FunctionType = this.functionType;
            }

            this.CurrentPageVm.Shown();
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:機器情報終了");
        }

        private void ExecuteShowTrialRunPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:機器情報開始");

            // Each call toggles the panel. PropertyChanged is raised by hand so bindings see the
            // new value before the panel is opened or closed.
            this.IsOpenTrialRunPanel = !this.IsOpenTrialRunPanel;
            this.OnPropertyChanged("IsOpenTrialRunPanel");
            if (this.IsOpenTrialRunPanel)
            {
                // The target motor is reassigned every time the panel opens, so it follows the
                // current selection.
                this.TrialRunPanelVm.TargetDevice = this.TargetMotor;
                this.TrialRunPanelVm.Shown();
            }
            else
            {
                this.TrialRunPanelVm.Closing();
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:機器情報終了");
        }

        private void ExecuteShowAlarmAndWarningDialogCommand(object parameter)
        {
            if (!(parameter is ServoAmp) &&
                PanatermManager.Instance.EditDevices.FirstOrDefault() == null)
            {
                // The dialog opens when given an amp, or when there is at least one edit device.
                // Otherwise there is nothing to show.
                return;
            }

            var vm = new AlarmAndWarningDialogVm();
            // A non-amp parameter leaves SelectedDevice at the value the new view model chose for
            // itself.
            vm.SelectedDevice = parameter as ServoAmp ?? vm.SelectedDevice;

            // Removing each handler before adding it keeps at most one subscription per event, so
            // each navigation request calls its handler once.
            vm.NavigateToParameterPageEvent -= this.CallScrollRelatedParameter;
            vm.NavigateToParameterPageEvent += this.CallScrollRelatedParameter;

            vm.NavigateToDriveRecorderPageEvent -= this.CallMoveDriveRecorder;
            vm.NavigateToDriveRecorderPageEvent += this.CallMoveDriveRecorder;

            vm.NavigateToDeteriorationDiagnosisPageEvent -= this.CallMoveDeteriorationDiagnosis;
            vm.NavigateToDeteriorationDiagnosisPageEvent += this.CallMoveDeteriorationDiagnosis;


            // The dialog is shown modally through ShowDialogWindow, after its navigation events
            // are wired to this view model.
            this.ShowDialogWindow(vm);
        }
        #endregion

    }
}
