/*
 * Page view model where the user picks one adjustment for the selected drive (manual tuning, motor
 * auto setup or AI tuning) and confirms with OK. Shown loads the selected drive, its first motor
 * child, the active window and the online state. CanExecute is true only while a choice is checked
 * and the drive is online. OkCommandExecute rejects a moving motor, then runs the first checked
 * option in the order manual, motor auto setup, AI tuning. Manual switches page, auto setup starts
 * after an optional parameter write, and AI opens the tuning view under a named mutex. Shown must
 * run before OK, since OK reads the Motor and window captured there.
 */
using SolveRex.ViewModel;
using static SampleProject.Drivers.WELVAREX7.Enums;
using SampleProject.Model;
using SampleProject.Model.AITuning;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.MotorAutoSetupControl;
using SampleProject.Properties;
using SampleProject.ViewModel.AITuning;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.ParameterSettings;
using SampleProject.ViewModel.Pages;
using SampleProject.Types.Enums;
using System;
using System.Linq;
using System.Threading;
using System.Windows;
using SolveRex;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.A6Tuning
{
    /// <summary>
    /// 微調整選択
    /// </summary>
    public class AutoAdjustmentA6SelectorPageVm : PageVmBase
    {
        private bool isCheckedManualTuning;
        private bool isCheckedMotorAutoSetup;
        private bool isCheckedAiTuning;
        /// <summary>
        /// Owner for the moving-motor error dialog, captured in Shown from the active application
        /// window.
        /// </summary>
        private Window window;
        private ServoAmp amp;
        /// <summary>
        /// Taken from the manager singleton when the page is constructed and used by the motor auto
        /// setup branch.
        /// </summary>
        private MotorAutoSetupControl motorAutoSetupControl = WelvarexManager.Instance.MotorAutoSetupControl;

        public AutoAdjustmentA6SelectorPageVm()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ページ開始");
            this.OKCommand = new DelegateCommand(OkCommandExecute);
        }

        /// <summary>
        /// ドライブ
        /// </summary>
        public ServoAmp Amp
        {
            get { return this.amp; }
            private set
            {
                this.amp = value;
                // IsLinearAmp depends on the drive, so it is re-raised, and the auto setup choice
                // is cleared whenever the drive changes.
                this.OnPropertyChanged(() => this.IsLinearAmp);
                this.IsCheckedMotorAutoSetup = false;
                this.OnPropertyChanged(() => this.IsCheckedMotorAutoSetup);
            }
        }

        /// <summary>
        /// 接続されているモータ
        /// </summary>
        public Motor Motor { get; private set; }

        /// <summary>
        /// OKコマンド
        /// </summary>
        public DelegateCommand OKCommand { get; set; }

        /// <summary>
        /// ダイアログの結果
        /// </summary>
        public bool DialogResult { get; set; }

        #region 画面のタイトル

        /// <summary>
        /// 調整
        /// </summary>
        public string Title
        {
            get { return "調整"; }
        }

        #endregion

        #region マニュアルチューニング

        public bool IsCheckedManualTuning
        {
            get { return this.isCheckedManualTuning; }
            set
            {
                this.isCheckedManualTuning = value;
                this.OnPropertyChanged(() => this.IsCheckedManualTuning);
                // Every checkbox setter also raises CanExecute, because that getter reads all
                // three flags.
                this.OnPropertyChanged(() => this.CanExecute);
            }
        }

        #endregion

        #region 初期増幅率調整

        public bool IsCheckedMotorAutoSetup
        {
            get
            {
                return this.isCheckedMotorAutoSetup;
            }

            set
            {
                this.isCheckedMotorAutoSetup = value;
                this.OnPropertyChanged(() => this.IsCheckedMotorAutoSetup);
                this.OnPropertyChanged(() => this.CanExecute);
            }
        }
        public bool IsLinearAmp
        {
            // Reads Amp.ProductNo, so it has a value only after Shown has set Amp.
            get { return SeriesInfo.Instance.IsLinearAmp(this.Amp.ProductNo); }
        }

        #endregion

        #region AIチューニング
        /// <summary>
        /// [AIチューニング]チェック状態
        /// </summary>
        public bool IsCheckedAiTuning
        {
            get { return this.isCheckedAiTuning; }
            set
            {
                this.isCheckedAiTuning = value;
                this.OnPropertyChanged(() => this.IsCheckedAiTuning);
                this.OnPropertyChanged(() => this.CanExecute);
            }
        }
        #endregion

        /// <summary>
        /// 実行可能?
        /// </summary>
        public bool CanExecute
        {
            get
            {
                // True when at least one option is checked and the drive is online.
                return (IsCheckedManualTuning || IsCheckedAiTuning || IsCheckedMotorAutoSetup) && this.IsOnline;
            }
        }

        /// <summary>
        /// Online接続確認
        /// </summary>
        public bool IsOnline { get; set; }

        /// <summary>
        /// ページ遷移処理デリゲート
        /// </summary>
        public Action<SubFunctionTypes> ChangePageAction { get; set; }

        #region メーカーモード関連

        /// <summary>
        /// メーカーモード？
        /// </summary>
        public bool IsMaker { get { return WelvarexManager.Instance.IsMakerMode; } }
        #endregion

        /// <summary>
        /// リニアモータ初期増幅率調整
        /// </summary>
        public string LinearMotorInitialAdjustment
        {
            get { return Resources.LinearMotorInitialAdjustment + "(MotorAutoSetup)"; }
        }

        /// <summary>
        /// 表示時処理
        /// </summary>
        public override void Shown()
        {
            P7Log.Print(P7LogTypes.Normal, "初期表示時処理:開始");
            // The active window at display time becomes the owner for the moving-motor error
            // dialog.
            window = Application.Current.Windows.OfType<Window>().SingleOrDefault(w => w.IsActive);
            this.Amp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            // Motor is the drive's first child if that child is a Motor, otherwise null.
            this.Motor = this.Amp.Children.FirstOrDefault() as Motor;

            // The online state is read from the selected device again; UpdateOnlineInfo raises the
            // notifications that the plain IsOnline auto property does not.
            this.UpdateOnlineInfo(WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault().IsOnline);
            this.OnPropertyChanged(() => this.CanExecute);
            P7Log.Print(P7LogTypes.Normal, "初期表示時処理:終了");
        }

        /// <summary>
        /// 切替停止 :Returns True：保存ダイアログ表示を中断
        /// </summary>
        /// <param name="closeReason">終了理由</param>
        /// <returns>True：保存ダイアログ表示を中断</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ページ終了");
            // Returning false lets the save dialog be shown.
            return false;
        }

        /// <summary>
        /// OnlineInfo Update
        /// </summary>
        /// <param name="isOnline"></param>
        public void UpdateOnlineInfo(bool isOnline)
        {
            // IsOnline has no notifying setter, so both IsOnline and CanExecute are raised here.
            this.IsOnline = isOnline;
            this.OnPropertyChanged(() => this.IsOnline);
            this.OnPropertyChanged(() => this.CanExecute);
        }

        #region コマンド

        /// <summary>
        /// [OK]コマンド実行処理実装
        /// </summary>
        private void OkCommandExecute()
        {
            P7Log.Print(P7LogTypes.Normal, Title + "ページ:実行開始");

            // A pending rotate or error-code step counts as the motor moving, and nothing runs.
            if (this.Motor.NextStepCommand == ComStepMode.ROTATE_MINUS
            || this.Motor.NextStepCommand == ComStepMode.ROTATE_PLUS
            || this.Motor.NextStepCommand == ComStepMode.GET_ERROR_CODE)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorMotorMoving, this.window);
                P7Log.Print(P7LogTypes.Normal, Title + "ページ:実行終了(モーター動作中のため中止)");
                return;
            }

            // ドライブユニットを取得
            var amp = WelvarexManager.Instance.EditDevices.FirstOrDefault(d => d.IsSelected && d.HasChildrenItem);

            // TestBoxチェック
            if (IsCheckedAiTuning && !AITuningPreference.CanUseAiTunig(amp))
            {
                // When AI tuning is chosen and the drive cannot use it, the command ends here
                // without the end-of-run log line.
                return;
            }

            this.DialogResult = true;

            if (this.DialogResult)
            {
                // Options are tried in order, so with several checked only the first runs; manual
                // tuning opens the post-tuning page through ChangePageAction, which may be null.
                if (this.IsCheckedManualTuning)
                {
                    this.ChangePageAction?.Invoke(SubFunctionTypes.A7PostAutoTuning);
                }
                else if (this.IsCheckedMotorAutoSetup)
                {
                    var dResult = MessageDialog.ShowDialog(MessageDialog.MessageTypes.Confirmation, Resources.MsgMotorAutoSetupStartConfirm, Application.Current.MainWindow);
                    if (dResult == MessageBoxResult.Yes)
                    {
                        var isDevModify = false;
                        // Unwritten parameter edits are offered for writing first, and setup
                        // starts whether or not the user agrees.
                        if (this.Amp.GetModifiedParameters(ref isDevModify).Any())
                        {
                            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.Confirmation, Resources.MsgWriteParameterConfirmForAutoParameterUpdatePage, Application.Current.MainWindow) == MessageBoxResult.Yes)
                            {
                                // パラメータ書き込み実施
                                ShowDialogWindow(new ParameterWriteDialogVm(0, false));
                            }
                        }

                        // When Start returns false, the unsupported-drive error is shown.
                        var startSetup = this.motorAutoSetupControl.Start();
                        if (!startSetup)
                        {
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.UnsupportedAmp, Application.Current.MainWindow);
                        }
                    }
                }
                else
                {
                    // The named system mutex lets only one AI tuning session run at a time;
                    // WaitOne(0) fails at once when another thread or process holds it.
                    using (Mutex mtx = new Mutex(false, "WELVAREX7_AITuning"))
                    {
                        if (!mtx.WaitOne(0, false))
                        {
                            var message = AICoreSentinel.Instance.GetErrorMessage("2.6.1");
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, message, Application.Current.MainWindow);
                            // This return comes before the try, so ReleaseMutex runs only when the
                            // mutex was acquired.
                            return;
                        }
                        try
                        {
                        bool isRecoveryStart = false;
                        // When a previous session can be resumed the user is asked first;
                        // accepting skips the work warning and the work initialisation.
                        if (AITuningPageBaseVm.IsEnableRecoveryStart())
                        {
                            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.Confirmation, Resources.MsgConfirmRecoveryStart, Application.Current.MainWindow) == MessageBoxResult.Yes)
                            {
                                isRecoveryStart = true;
                            };
                        }

                        if(!isRecoveryStart)
                        {
                            // Declining the work warning shows a second error message and ends
                            // without opening the tuning view.
                            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.Confirmation, Resources.MsgWarningAITWork, Application.Current.MainWindow) != MessageBoxResult.Yes)
                            {
                                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorBootAITNotOMT, Application.Current.MainWindow);
                                return;
                            }

                            // AITワーク初期値設定&エラーチェック
                            if (!AITuningPreference.InitAITWork(amp))
                            {
                                // A failed work initialisation ends the command before the tuning
                                // view opens.
                                return;
                            }
                        }

                        // AITチューニングページ表示
                        var vm = new AITuningPageBaseVm();
                        vm.IsRecoveryStart = isRecoveryStart;
                        // After ShowDialogWindow returns, the AI option is cleared and parameters
                        // are restored when the view model reports IsRecoveryParameter.
                        this.ShowDialogWindow(vm);
                        this.IsCheckedAiTuning = false;
                        if (vm.IsRecoveryParameter())
                        {
                            AITuningPageBaseVm.RestoreParameters();
                        }
                        }
                        finally
                        {
                            // Released in finally, so an exception during tuning still frees the
                            // mutex for the next session.
                            mtx.ReleaseMutex();
                        }
                    }

                }
            }
            // The early returns above skip this end-of-run log line.
            P7Log.Print(P7LogTypes.Normal, Title + "ページ:実行終了");
        }

        #endregion
    }
}
