/*
 * Runs a three-step auto-adjustment dialog over the shared A7TuningModel instance. The constructor
 * picks the target device, builds the three page view models and backs up the target's user
 * parameters. Setting StepNo swaps the current page and decides whether the advance command is
 * enabled. The step 2 page reports back through callbacks that close the dialog, return to step 1
 * or re-enable advancing. When closing proceeds away from step 3 and not for a step change, the
 * model's Return is called and IsReturnedParameters is set.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Windows;

namespace SampleProject.ViewModel.A7StandardTuning
{
    public class AutoAdjustmentA7DialogVm : DialogVmBase
    {
        #region プロパティ
        private A7StepPageVmBase currentPageVm;
        private int stepNo;

        private readonly List<A7StepPageVmBase> tuningPages = new List<A7StepPageVmBase>();

        private bool progCommandEnable = true;
        #endregion

        public AutoAdjustmentA7DialogVm()
        {
            this.ProgCommand = new DelegateCommand(this.ExecuteProgCommand);
            this.SaveCommand = new DelegateCommand(this.ExecuteSaveCommand);

            // The target is the first edited device that both has children and is selected;
            // BackupParameters reads it, so this assignment must come first.
            A7TuningModel.Instance.Target = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x.HasChildrenItem && x.IsSelected);

            // Steps 1 and 3 get the main window view model's splash show and close delegates.
            Action<string, Action> showSplash = (Application.Current.MainWindow.DataContext as MainWindowVm).ShowSplash;
            Action closeSplash = (Application.Current.MainWindow.DataContext as MainWindowVm).CloseSplash;
            tuningPages.Add(new AutoAdjustmentA7Step1PageVm() { ShowSplash = showSplash, CloseSplash = closeSplash });
            // Step 2 gets callbacks instead, letting it close the dialog, go back to step 1 or
            // re-enable the advance command.
            tuningPages.Add(new AutoAdjustmentA7Step2PageVm(this.CloseDialogEvent, this.MoveSettingPageEvent, this.EnableNextCommandEvent));

            tuningPages.Add(new AutoAdjustmentA7Step3PageVm() { ShowSplash = showSplash, CloseSplash = closeSplash });

            BackupParameters();
            IsReturnedParameters = false;
        }

        public string Title => Properties.Resources.TitleAutoAdjustmentA7;

        public int StepNo { get => stepNo; set
            {
                // StepNo is 1-based; with three pages, 0 or 4 is ignored and the current page
                // stays.
                if (value < 1 || value > tuningPages.Count) return;

                stepNo = value;

                // For example, StepNo 3 selects tuningPages[2], the step 3 page.
                CurrentPageVm = tuningPages[stepNo - 1];
                OnPropertyChanged(() => StepNo);

                // On step 2 advancing stays disabled until the page raises EnableNextCommandEvent.
                if (stepNo == 2) ProgCommandEnable = false;
                else ProgCommandEnable = true;
            }
        }

        public A7StepPageVmBase CurrentPageVm { get => currentPageVm; set
            {
                // The first assignment has no previous page, so Closing is skipped; the old page
                // closes before the new one is shown.
                currentPageVm?.Closing(CloseReason.StepChange);
                currentPageVm = value;
                currentPageVm.Shown();
                OnPropertyChanged(()=>CurrentPageVm);
            }
        }
        public DelegateCommand ProgCommand { get; }
        public DelegateCommand SaveCommand { get; }

        public bool ProgCommandEnable { get => progCommandEnable;
            set
            {
                progCommandEnable = value;
                OnPropertyChanged(() => ProgCommandEnable);
            }
        }
        public bool IsReturnedParameters { get; private set; }

        public override void Shown()
        {
            StepNo = 1;
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // The page is always told Succession, whatever reason the dialog received.
            bool rtn = CurrentPageVm.Closing(CloseReason.Succession);

            if (!rtn)
            {
                if (A7TuningModel.Instance.Result != null && A7TuningModel.Instance.Result.ResultWaveGraphicData != null)
                {
                    A7TuningModel.Instance.Result.ResultWaveGraphicData = null;
                }

                //意図して閉じるとき以外で、応答性評価設定の終了処理となるとき、ダイアログを閉じる前にパラメーターを戻す
                if (closeReason != CloseReason.StepChange && !(CurrentPageVm is AutoAdjustmentA7Step3PageVm))
                {
                    // Reached when the page's Closing returned false; closing from step 3 skips
                    // this, so its results are kept.
                    A7TuningModel.Instance?.Return();
                    IsReturnedParameters = true;
                }
            }

            return rtn;
        }

        private void ExecuteProgCommand()
        {
            // Advancing from step 1 is refused while the target's servo is on, with a message
            // shown instead.
            if (StepNo == 1 && A7TuningModel.Instance.Target.IsServoOn)
            {
                Application.Current.Dispatcher.Invoke(() => {MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Properties.Resources.MsgRequestServoOff, Application.Current.MainWindow); });
                return;
            }

            // Before the last page, advancing needs CanNextStep; on the last page the button
            // instead asks to confirm and closes the dialog.
            if (StepNo < tuningPages.Count)
            {
               if (!CurrentPageVm.CanNextStep())
                {
                    return;
                }
                else
                {
                    StepNo++;
                    return;
                }
            }

            if (CurrentPageVm.ConfirmCloseDialog())
            {
                CloseDialogWindow(this);
            }
        }

        private void ExecuteSaveCommand()
        {
            // Save only applies to the third page.
            if (tuningPages[2] is AutoAdjustmentA7Step3PageVm step3)
            {
                step3.Save();
            }
        }

        #region event method
        private void EnableNextCommandEvent(object sender)
        {
            ProgCommandEnable = true;
        }

        private void CloseDialogEvent(object sender)
        {
            // Closing goes through the application dispatcher.
            Application.Current.Dispatcher.Invoke(() => { CloseDialogWindow(this); });
        }

        private void MoveSettingPageEvent(object sender)
        {
            StepNo = 1;

            // The sender is cast to A7StepPageVmBase; when it reports an alarm, step 1 keeps
            // advancing disabled.
            if (((A7StepPageVmBase)sender).IsAlarm)
            {
                ProgCommandEnable = false;
            }
            else
            {
                ProgCommandEnable = true;
            }
        }
        #endregion

        private void BackupParameters()
        {
            // Clearing first keeps an earlier backup from being mixed with this one.
            A7TuningModel.Instance.BkParams.Clear();

            //シャドウメモリのユーザーパラーメーターをバックアップ
            foreach (var param in A7TuningModel.Instance.Target.Childs[0].SettingParameters.Where(x => x.ParameterType == Model.ParameterSettings.ParameterType.USER))
            {
                // Only USER-type parameters of the target's first child are copied.
                var cloneParameter = new Model.ParameterSettings.Parameter(param, false, true);

                A7TuningModel.Instance.BkParams.Add(cloneParameter);
            }
        }
    }
}
