/*
 * Builds two lists of display strings for a servo amp's drive recorder measurement condition: the
 * condition it has now, and the condition that copying the amp's wave graphic parameter would
 * produce. All the work happens in the constructor. The apply command only sets IsApplied and
 * closes the dialog, so IsApplied stays false unless the user applies.
 */
using System.Collections.ObjectModel;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.ViewModel.Dialogs;
using SampleProject.Properties;

namespace SampleProject.ViewModel.DriveRecorder
{
    /// <summary>
    /// 計測条件コピーダイアログのViewModelクラス
    /// </summary>
    public class CopyConditionToDriveRecorderDialogVm : DialogVmBase
    {

        #region プロパティ
        /// <summary>
        /// 適用前計測条件
        /// </summary>
        public ObservableCollection<string> CurrentMeasurementParameter { get; set; } = new ObservableCollection<string>();
        /// <summary>
        /// 適用後計測条件
        /// </summary>
        public ObservableCollection<string> AfterMeasurementParameter { get; set; } = new ObservableCollection<string>();
        #endregion 
        #region タイトル
        public string Title => Resources.CopyConditionToDriveRecorder;
        #endregion
        #region 適用
        /// <summary>
        /// 適用コマンド
        /// </summary>
        public DelegateCommand ApplyCommand { get; set; }
        /// <summary>
        /// OKクリックフラグ
        /// </summary>
        public bool IsApplied { get; private set; } = false;
        #endregion
        #region コンストラクタ

        /// <summary>
        /// コンストラクタです
        /// </summary>        
        public CopyConditionToDriveRecorderDialogVm(ServoAmp amp)
        {
            // This runs before the drive recorder's WaveGraphicParameter is read on the next line.
            amp.InitDriveRecorderWaveGraphicParameter();

            // Both lists are formatted with amp.PIN and the first child's SettingParameters, so
            // amp.Childs must hold at least one element.
            CurrentMeasurementParameter = amp.DriveRecorder.WaveGraphicParameter.GetMeasurementParameterStr(amp.PIN, amp.Childs[0].SettingParameters);
            // The copy is built from the amp's own WaveGraphicParameter through a static factory.
            // Only strings come out of it; nothing is written back to the amp here.
            AfterMeasurementParameter = SampleProject.Model.DriveRecorder.DriveRecorder.CreateCopyConditionFromWaveGraphic(amp.WaveGraphicParameter).GetMeasurementParameterStr(amp.PIN, amp.Childs[0].SettingParameters);
            ApplyCommand = new DelegateCommand(ExecuteApplyCommand);
        }

        /// <summary>
        /// 適用コマンド
        /// </summary>
        private void ExecuteApplyCommand()
        {
            // The flag is set before CloseDialogWindow runs, so it is already true when the close
            // handler runs.
            IsApplied = true;
            CloseDialogWindow.Invoke(this);
        }

        #endregion

    }

}
