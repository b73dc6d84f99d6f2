/*
 * Gathers the connected amplifier's data, parameters, wave graphics and three linear auto-setup
 * parameter sets into one MASFileData. It saves them with MASFileIO on a worker thread while a
 * splash is shown. The name defaults to the current time and the folder to the user's documents
 * folder. The window closes only after a successful save, so a failed save can be retried with
 * another name or folder.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Threading.Tasks;
using System.Windows;

namespace MotorAutoSetup.ViewModel.Dialogs
{
    /// <summary>
    /// Saves the connected amplifier's setup data under a chosen name in a chosen folder.
    /// </summary>
    public class SaveMASDataDialogVm : ViewModelBase
    {
        public SaveMASDataDialogVm()
        {
            // Seventeen digits, from the year down to milliseconds, so two saves in the same
            // second still get different default names.
            this.FileName = DateTime.Now.ToString("yyyyMMddHHmmssfff");
            this.FolderPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
            this.SaveCommand = new DelegateCommand(this.SaveCommandExecute);
            this.CancelCommand = new DelegateCommand(() => this.CloseWindowEvent?.Invoke(this, null));
        }

        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;

        public string FileName { get; set; }
        public string FolderPath { get; set; }
        public DelegateCommand SaveCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }

        private async void SaveCommandExecute()
        {
            var amp = MotorAutoSetupManager.Instance.ServoAmp;
            var data = new MASFileData
            {
                FileName = this.FileName,
                TimeStamp = DateTime.Now,
                AmpData = amp.AmpData,
                Parameters = amp.Parameters,
                WaveGraphics = amp.WaveGraphics
            };
            // Added in this order: step 2, CoCuRsp, then step 3.
            data.LinearAutoSetupParameter.Add(amp.LinearAutoSetupParameterStep2);
            data.LinearAutoSetupParameter.Add(amp.LinearAutoSetupParameterCoCuRsp);
            data.LinearAutoSetupParameter.Add(amp.LinearAutoSetupParameterStep3);

            this.ShowSplashDialogEvent?.Invoke(this, new ShowMessageArgs { Message = Resources.MsgFileSaving });
            var result = MASFileIO.FileSaveResult.AnotherError;
            await Task.Run(() => result = MASFileIO.SaveMASFile(this.FolderPath, data));
            this.CloseSplashDialogEvent?.Invoke(this, null);

            // The success message has %FILENAME% replaced by the entered name. A path-too-long
            // result gets its own message, and every other failure gets the general one.
            string message = result == MASFileIO.FileSaveResult.Success ? Resources.MsgFileSaved.Replace("%FILENAME%", this.FileName)
                : result == MASFileIO.FileSaveResult.PathTooLong ? Resources.MsgErrorFileSaveForPathTooLong : Resources.MsgErrorFileSaved;
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, message, Application.Current.MainWindow);
            if (result == MASFileIO.FileSaveResult.Success)
            {
                this.CloseWindowEvent?.Invoke(this, null);
            }
        }
    }
}
