/*
 * View model of the main window: it creates the common settings page and the auto-setup page view
 * models and connects them, so that a MAS data change reported by the settings page reaches the
 * setup page. Dialog and splash requests are raised as events for the view to handle. IsOnline
 * reflects the shared servo amp's connection state and is refreshed by its connection-changed
 * event. Saving a file runs on a background task behind a splash that stays up for at least half a
 * second, then shows a message that depends on the result.
 */
using SolveRex;
using SolveRex.ViewModel;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using MotorAutoSetup.View;
using MotorAutoSetup.ViewModel.Pages;
using System;
using System.Threading.Tasks;
using System.Windows;

namespace MotorAutoSetup.ViewModel
{
    public class MotorAutoSetupWindowVm : ViewModelBase
    {
        public MotorAutoSetupWindowVm()
        {
            CommonSettingVm = new CommonSettingPageVm();
            // 중복호출 방지 - Remove 다음에 Add 실행
            CommonSettingVm.MasDataChanged -= NotifyMasDataChanged;
            CommonSettingVm.MasDataChanged += NotifyMasDataChanged;

            // Splash requests from the settings page go through this class's own events, so the
            // view only has to subscribe here.
            CommonSettingVm.MainWindowShowSplashDialog += ShowSplashDialog;
            CommonSettingVm.MainWindowCloseSplashDialog += CloseSplashDialog;

            MotorAutoSetupVm = new MotorAutoSetupPageVm();

            // The servo amp belongs to the shared manager instance, which this view model
            // subscribes to rather than owns.
            MotorAutoSetupManager.Instance.ServoAmp.ConnectionChangedEventHandler -= ConnectionChanged;
            MotorAutoSetupManager.Instance.ServoAmp.ConnectionChangedEventHandler += ConnectionChanged;
        }

        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;

        public MotorAutoSetupWindow View { get; set; }

        public CommonSettingPageVm CommonSettingVm { get; set; }
        public MotorAutoSetupPageVm MotorAutoSetupVm { get; set; }

        public bool IsOnline
        {
            get
            {
                // Read fresh on every access with no cached field, so raising PropertyChanged in
                // ConnectionChanged is enough for bindings to query the amp again.
                return MotorAutoSetupManager.Instance.ServoAmp.GetAmpState() == ServoAmp.ConnectionState.Connect;
            }
        }

        #region 메시지 다이얼로그
        public MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.Alert)
        {
            var args = new ShowMessageArgs { Message = message, Type = type };
            // The handler runs synchronously and fills Result; with no subscriber, Result stays at
            // its default, MessageBoxResult.None.
            ShowMessageDialogEvent?.Invoke(this, args);

            return args.Result;
        }
        #endregion

        public void ShowSplashDialog(string message)
        {
            var args = new ShowMessageArgs { Message = message };
            ShowSplashDialogEvent?.Invoke(this, args);
        }

        public void CloseSplashDialog()
        {
            // Handlers receive null instead of an EventArgs instance.
            CloseSplashDialogEvent?.Invoke(this, null);
        }

        public void NotifyMasDataChanged()
        {
            MotorAutoSetupVm.NotifyMasDataChanged();
        }

        public void SetOverlay(bool isOverlay, string text)
        {
            CommonSettingVm.IsOverlay = isOverlay;
            MotorAutoSetupVm.SetOverlay(isOverlay, text);
        }

        public void SetSaveFileData(string baseFolderPath, MASFileData fileData)
        {
            // Because ExecuteSaveFileData is async void, this method returns before the save
            // finishes and callers cannot observe its result.
            ExecuteSaveFileData(baseFolderPath, fileData);
        }

        private async void ExecuteSaveFileData(string baseFolderPath, MASFileData fileData)
        {
            // Minimum time, in milliseconds, that the splash stays up.
            int waitWriteTime = 500;

            MASFileIO.FileSaveResult writeResult = MASFileIO.FileSaveResult.Success;

            ShowSplashDialog(Resources.MsgFileSaving);
            await Task.Run(() =>
            {
                var writeStartTime = DateTime.Now;
                writeResult = MASFileIO.SaveMASFile(baseFolderPath, fileData);

                var elapsedTime = (DateTime.Now - writeStartTime);
                // Pads short saves: a save that takes 120 ms sleeps another 380 ms, while one
                // taking 700 ms does not sleep.
                if (elapsedTime.TotalMilliseconds < waitWriteTime)
                {
                    System.Threading.Thread.Sleep(waitWriteTime - (int)elapsedTime.TotalMilliseconds);
                }
            });
            // After the await, execution continues on the UI thread, so the splash is closed
            // before the result message is shown.
            CloseSplashDialog();

            if (writeResult == MASFileIO.FileSaveResult.Success)
            {
                string message = Resources.MsgFileSaved;
                // Fills the %FILENAME% placeholder in the localized text with the saved file's
                // name.
                message = message.Replace("%FILENAME%", fileData.FileName);
                MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Alert, message, Application.Current.MainWindow);
            }
            else if (writeResult == MASFileIO.FileSaveResult.PathTooLong)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert, Resources.MsgErrorFileSaveForPathTooLong, Application.Current.MainWindow);
            }
            else if (writeResult == MASFileIO.FileSaveResult.AnotherError)
            {
                // AnotherError and any other result show the same generic save-error message.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert, Resources.MsgErrorFileSaved, Application.Current.MainWindow);
            }
            else
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Alert, Resources.MsgErrorFileSaved, Application.Current.MainWindow);
            }
        }

        private void ConnectionChanged(object sender)
        {
            OnPropertyChanged(() => IsOnline);
        }
    }

    #region Show Message Dialog Event Args
    /// <summary>
    /// Carries the message and dialog type to the handler and returns the user's choice in Result;
    /// splash requests use only Message.
    /// </summary>
    public class ShowMessageArgs : EventArgs
    {
        public string Message { get; set; }

        public MessageDialog.MessageTypes Type { get; set; }

        public MessageBoxResult Result { get; set; }
    }
    #endregion

}
