/*
 * Backs the buttons shared by all pages. Save, copy, write and EEPROM write are passed straight to
 * MotorAutoSetupManager, while opening files is done here. The chosen .lms files are loaded on a
 * worker thread behind the main window's splash, the loaded ones are appended to the manager's
 * file list, and the failures are reported afterwards. MasDataChanged is raised only when at least
 * one file loaded.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Threading.Tasks;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// The buttons beside every page: open setup data files, save, copy a file's data to the
    /// amplifier, write the parameters, write to EEPROM.
    /// </summary>
    public class CommonSettingPageVm : ViewModelBase
    {
        private bool isOverlay;

        public CommonSettingPageVm()
        {
            this.OpenFileCommand = new DelegateCommand(this.OpenFileCommandExecute);
            this.SaveCommand = new DelegateCommand(() => MotorAutoSetupManager.Instance.SaveCommandExec());
            this.CopyCommand = new DelegateCommand(() => MotorAutoSetupManager.Instance.StartCopyMASDataDialog());
            this.WriteCommand = new DelegateCommand(() => MotorAutoSetupManager.Instance.WriteCommandExec());
            this.WriteEepromCommand = new DelegateCommand(() => MotorAutoSetupManager.Instance.WriteEEPROMCommandExec());
        }

        /// <summary>解析データの一覧が変わった</summary>
        public event Action MasDataChanged;
        public event Action<string> MainWindowShowSplashDialog;
        public event Action MainWindowCloseSplashDialog;

        public DelegateCommand OpenFileCommand { get; private set; }
        public DelegateCommand SaveCommand { get; private set; }
        public DelegateCommand CopyCommand { get; private set; }
        public DelegateCommand WriteCommand { get; private set; }
        public DelegateCommand WriteEepromCommand { get; private set; }

        public bool IsOverlay
        {
            get { return this.isOverlay; }
            set { this.isOverlay = value; this.OnPropertyChanged(() => this.IsOverlay); }
        }

        private async void OpenFileCommandExecute()
        {
            string[] files;
            // The WinForms dialog is disposed once the names are read, and cancelling it ends the
            // command before any splash appears.
            using (var ofd = new System.Windows.Forms.OpenFileDialog())
            {
                ofd.Title = Resources.MsgFileDiarogTitle;
                // Only .lms files are offered, though LoadMASFile can still report an unsupported
                // extension.
                ofd.Filter = "MotorAutoSetup Data File(*.lms)|*.lms";
                ofd.Multiselect = true;
                if (ofd.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {
                    return;
                }
                files = ofd.FileNames;
            }

            this.MainWindowShowSplashDialog?.Invoke(Resources.MsgFileReading);
            // Both lists are filled on the worker and read only after the await, back on the
            // calling thread.
            var errors = new System.Collections.Generic.List<string>();
            var loaded = new System.Collections.Generic.List<MASFileData>();
            await Task.Run(() =>
            {
                foreach (var file in files)
                {
                    MASFileData data;
                    // Each file is loaded on its own, so one bad file does not stop the rest;
                    // every failure adds one message, chosen by its result.
                    switch (MASFileIO.LoadMASFile(file, MotorAutoSetupManager.Instance.CheckDiffSeriesFunc, out data))
                    {
                        case MASFileIO.FileLoadResult.Success:
                            loaded.Add(data);
                            break;
                        case MASFileIO.FileLoadResult.NotSupportExtension:
                            errors.Add(Resources.MsgErrNotSupportExtensionFile);
                            break;
                        case MASFileIO.FileLoadResult.AccessDenied:
                            errors.Add(Resources.MsgErrorCannotReadFileForAccessDeniedError);
                            break;
                        case MASFileIO.FileLoadResult.DiffSeries:
                            errors.Add(Resources.MsgFileReadDiffSeiries);
                            break;
                        default:
                            errors.Add(Resources.MsgErrorCannotRead);
                            break;
                    }
                }
            });
            this.MainWindowCloseSplashDialog?.Invoke();

            // Example: for three files where two load and one is access-denied, two entries are
            // added, MasDataChanged is raised once and one message is shown.
            MotorAutoSetupManager.Instance.MASFileList.AddRange(loaded);
            if (loaded.Count > 0)
            {
                this.MasDataChanged?.Invoke();
            }
            // Messages are shown one dialog at a time after the splash has closed; with no page
            // view-model they are not shown at all.
            foreach (var error in errors)
            {
                MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(error, MessageDialog.MessageTypes.OK);
            }
        }
    }
}
