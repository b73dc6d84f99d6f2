/*
 * Backs a page that edits a selected servo drive's oscillation-protection and gain-related
 * parameters, writing each edit straight to the drive's RAM and reading the stored value back.
 * Shown picks the selected device, and SetInitValue then chooses the feedback gain parameter,
 * subscribes Param_PropertyChanged to ten setting parameters and raises the change notifications;
 * Closing unsubscribes them again. Each write pauses connection polling, runs on a worker thread
 * behind a splash shown for at least MinShowLoadSplashTime, and then resumes polling. A gain write
 * also re-reads seven dependent parameters and can move the OscillationAutoSuppression state,
 * which the gain setter, the protection dialog and IsEnableProtectiveFunction all change.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.A7PostAutoTuning;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.A7PostAutoTuning;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Threading.Tasks;
using System.Windows;

namespace SampleProject.ViewModel.LoadFluctuationSuppression
{
    /// <summary>
    /// Implements IDeviceConnectionChanged so that connection changes of the selected drive refresh
    /// IsOnline.
    /// </summary>
    public class LoadFluctuationSuppressionPageVm : PageVmBase, IDeviceConnectionChanged
    {
        #region Constructor

        public LoadFluctuationSuppressionPageVm(PageVmBase parentPageVm)
        {
            ParentPageVm = parentPageVm;
            // The command opens its dialog through ParentPageVm, so a parent must be passed in for
            // the protection settings dialog to appear.
            ProtectiveFunctionCommand = new DelegateCommand(ExecuteProtectiveFunctionCommand);
        }

        #endregion

        #region Fields

        /// <summary>
        /// Minimum time in milliseconds the writing splash stays up; the worker thread pads shorter
        /// writes with a sleep.
        /// </summary>
        private const int MinShowLoadSplashTime = 500;
        private const int WaitClearTime = 2000;

        private PostAutoTuningLoggingTypes currentTabType;
        private ServoAmp selectedAmp;
        /// <summary>
        /// Auto-suppression state: 0 when off, 1 once the protection dialog enables it or after a
        /// manual gain edit while active, 2 when a gain write reads back lower than backupFbGain
        /// while active.
        /// </summary>
        private int oscillationAutoSuppression;
        private readonly Dictionary<int, long> backupParametersForDisplay = new Dictionary<int, long>();
        private readonly Dictionary<int, long> backupParametersForSetting = new Dictionary<int, long>();
        private List<Parameter> watchingParameters;
        /// <summary>
        /// Last feedback gain value known to the page, compared with the drive's read-back after a
        /// gain write; it is accessed only inside lockFbGain.
        /// </summary>
        private long backupFbGain = 0;

        /// <summary>
        /// Guards backupFbGain together with the state change that depends on comparing it.
        /// </summary>
        private readonly object lockFbGain = new object();

        #endregion
        #region Properties

        public DelegateCommand ProtectiveFunctionCommand { get; private set; }
        private GridLength gridColWidthLeft = GridLength.Auto;
        /// <summary>
        /// Width of the left layout column, Auto until the view sets it; the setter notifies the
        /// view.
        /// </summary>
        public GridLength GridColWidthLeft
        {
            get
            {
                return gridColWidthLeft;
            }
            set
            {
                gridColWidthLeft = value;
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }

        /// <summary>
        /// 上位ページのViewModelへの参照
        /// PageVmからDialogを起動するために利用
        /// </summary>
        public PageVmBase ParentPageVm { get; set; }

        /// <summary>
        /// 出力モード
        /// モニタ／ログの現在の出力モード
        /// ページが切り替わる時等に、呼び出し元ページで切り替えられるため、
        /// hasWritingの時に使う
        /// </summary>
        public PostAutoTuningLoggingTypes CurrentTabType
        {
            get { return currentTabType; }
            set
            {
                currentTabType = value;
                OnPropertyChanged(() => CurrentTabType);
            }
        }

        /// <summary>
        /// オンライン接続中か（USBバスパワー接続時を除く）
        /// </summary>
        public bool IsOnline
        {
            get
            {
                // With no drive selected both flags fall back to false, so IsOnline is false.
                var isOnline = SelectedAmp?.IsOnline ?? false;
                var isUsbBP = SelectedAmp?.IsUsbBP ?? false;
                return isOnline && !isUsbBP;
            }
        }

        /// <summary>
        /// 選択中のドライブ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return selectedAmp; }
            set
            {
                selectedAmp = value;
                OnPropertyChanged(() => SelectedAmp);

                // IsOnline is derived from SelectedAmp, so it is announced again on every
                // selection change.
                OnPropertyChanged(() => IsOnline);
            }
        }

        /// <summary>
        /// Three-state view of Pr0.2, Pr0.4 and Pr1.2: true when Pr0.2 is 6, false only for the
        /// exact set Pr0.2 = 0, Pr0.4 = 100, Pr1.2 = 10000, and null for anything else, including
        /// no drive or a missing parameter. For example Pr0.2 = 0 with Pr0.4 = 90 gives null.
        /// </summary>
        public bool? IsSimpleAdjustment
        {
            get
            {
                if (Pr_0_2?.Value == 6)
                {

                    return true;

                }
                else if (Pr_0_2?.Value == 0)
                {
                    if (Pr_0_4?.Value == 100)
                    {
                        if (Pr_1_2?.Value == 10000)
                        {
                            return false;
                        }
                    }
                }

                return null;
            }
            // True writes only Pr0.2 = 6 and leaves Pr0.4 and Pr1.2 untouched; false writes the
            // whole set the getter reads as false; null changes nothing but still raises the
            // notifications. All three parameters must exist, since they are assigned without null
            // checks.
            set
            {
                if (value == true)
                {
                    Pr_0_2.Value = 6;

                }
                else if (value == false)
                {

                    Pr_0_2.Value = 0;
                    Pr_0_4.Value = 100;
                    Pr_1_2.Value = 10000;
                }

                OnPropertyChanged(() => Pr_0_2);
                OnPropertyChanged(() => Pr_0_4);
                OnPropertyChanged(() => Pr_1_2);
                OnPropertyChanged(() => IsSimpleAdjustment);
            }
        }

        /// <summary>
        /// Numeric form of FbGain for binding; it reads 0 until SetInitValue has chosen a gain
        /// parameter.
        /// </summary>
        public double FbGainValue
        {
            get
            {
                double ret = 0;
                if (FbGain != null)
                {
                    ret = FbGain.NumericValue;
                }
                return ret;
            }
            set
            {
                if (FbGain != null)
                {
                    // Only a real change leads to a drive write, but the notification is raised
                    // either way so the view resyncs.
                    var diff = FbGain.NumericValue != value;

                    FbGain.NumericValue = value;

                    OnPropertyChanged(() => FbGainValue);

                    if (diff)
                    {
                        // SetInitValue does not subscribe FbGain, so this direct call is what
                        // writes it. Param_PropertyChanged is async void and returns at its first
                        // await, so the locked block below runs while the write is still in
                        // progress.
                        Param_PropertyChanged(FbGain);
                    }

                    // backupFbGain takes the value just entered, which Param_PropertyChanged later
                    // compares with the read-back; an active state of 1 or 2 drops to 1, and 0
                    // stays 0.
                    lock (lockFbGain)
                    {
                        // リセットしてGainを手動で増加させた時に増幅を保護する機能が勝手に再スタートしないようにする
                        backupFbGain = FbGain.Value;
                        if (OscillationAutoSuppression > 0)
                        {
                            OscillationAutoSuppression = 1;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Set in SetInitValue from the display parameters, either Pr0.3 or Pr0.27 depending on
        /// Pr2.45.
        /// </summary>
        public Parameter FbGain { get; set; }
        
        /// <summary>
        /// Each Pr_x_y property searches the first child's setting parameters on every get for
        /// Assrotment x and No y, and returns null when no drive is selected or nothing matches;
        /// nothing is cached, so a new SelectedAmp is picked up on the next read.
        /// </summary>
        public Parameter Pr_6_23
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 23).FirstOrDefault();
            }
        }

        public string Pr_6_23Name
        {
            // The Name properties fall back to an empty string so a label stays blank when its
            // parameter is absent.
            get { return Pr_6_23 == null ? string.Empty : Pr_6_23.DisplayNameWithoutObjectCode; }
        }
       
        public Parameter Pr_6_24
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 24).FirstOrDefault();
            }
        }

        public string Pr_6_24Name
        {
            get { return Pr_6_24 == null ? string.Empty : Pr_6_24.DisplayNameWithoutObjectCode; }
        }

        public Parameter Pr_6_73
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 73).FirstOrDefault();
            }
        }

        public string Pr_6_73Name
        {
            get { return Pr_6_73 == null ? string.Empty : Pr_6_73.DisplayNameWithoutObjectCode; }
        }

        public Parameter Pr_6_74
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 74).FirstOrDefault();
            }
        }

        public string Pr_6_74Name
        {
            get { return Pr_6_74 == null ? string.Empty : Pr_6_74.DisplayNameWithoutObjectCode; }
        }

        public Parameter Pr_6_75
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 75).FirstOrDefault();
            }
        }

        public string Pr_6_75Name
        {
            get { return Pr_6_75 == null ? string.Empty : Pr_6_75.DisplayNameWithoutObjectCode; }
        }
        public Parameter Pr_6_76
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 6 && p.No == 76).FirstOrDefault();
            }
        }

        public string Pr_6_76Name
        {
            get { return Pr_6_76 == null ? string.Empty : Pr_6_76.DisplayNameWithoutObjectCode; }
        }

        public Parameter Pr_2_22
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 2 && p.No == 22).FirstOrDefault();
            }
        }

        public string Pr_2_22Name
        {
            get { return Pr_2_22 == null ? string.Empty : Pr_2_22.DisplayNameWithoutObjectCode; }
        }

        /// <summary>
        /// Its value picks the IsEnableProtectiveFunction column and decides IsSimpleAdjustment.
        /// </summary>
        public Parameter Pr_0_2
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 2).FirstOrDefault();
            }
        }



        public Parameter Pr_0_4
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 0 && p.No == 4).FirstOrDefault();
            }
        }

        public Parameter Pr_1_2
        {
            get
            {
                if (SelectedAmp == null)
                {
                    return null;
                }
                return SelectedAmp.Childs[0].SettingParameters.Where(p => p.Assrotment == 1 && p.No == 2).FirstOrDefault();
            }
        }
        public int OscillationAutoSuppression
        {
            get { return oscillationAutoSuppression; }
            // Only this class changes the state; the setter notifies the view every time.
            private set
            {
                oscillationAutoSuppression = value;
                OnPropertyChanged(() => OscillationAutoSuppression);
            }
        }

        /// <summary>
        /// Rows are indexed by the control mode from A7PostAutoTuningModel.GetControlMode and
        /// columns by Pr0.2, so the mode must be 0 to 2 and Pr0.2 0 to 7 or the lookup throws
        /// IndexOutOfRangeException. For example mode 2 with Pr0.2 = 6 is enabled, while mode 0
        /// with Pr0.2 = 7 defers to IsRecommendedNormalMode, which reads Pr6.32.
        /// </summary>
        public bool IsEnableProtectiveFunction
        {
            get
            {
                // 制御モード × Pr0.2 の値ごとの有効判定
                Func<bool>[,] enableTable = new Func<bool>[,] {
                    { () => false, () => true, () => true, () => true, () => true, () => false, IsRecommendedNormalModeWithVibrationControl, IsRecommendedNormalMode },
                    { () => false, () => true, () => true, () => true, () => true, () => false, () => false, IsRecommendedNormalMode },
                    { () => false, () => true, () => true, () => true, () => false, () => false, () => true, () => false }
                };
                
                // A missing Pr0.2 gives false without touching the table. Reading the property has
                // a side effect: each false result clears the drive's IsEnableProtective flag and
                // resets the state to 0, so a view merely re-reading it can switch protection off.
                var enable = Pr_0_2 != null && enableTable[(int)A7PostAutoTuningModel.GetControlMode(SelectedAmp), Pr_0_2.Value].Invoke();
                if (!enable)
                {
                    // 無効になる場合は振動自動抑制を解除する
                    CancelOscillationAutoSuppression();
                }
                return enable;
            }
        }
        #endregion


        #region Methods

        /// <summary>
        /// ページを表示する直前
        /// </summary>
        public override void Shown()
        {
            // 選択中のアンプをセットする
            SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            // SetInitValue uses SelectedAmp without a null check, so a device marked IsSelected
            // must exist when the page is shown.
            SetInitValue();
        }

        /// <summary>
        /// ページを非表示にする直前
        /// </summary>
        /// <param name="closeReason">ページを閉じる理由</param>
        /// <returns>ページを閉じるときはtrue、閉じない場合はfalse</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // watchingParameters is only created in SetInitValue, so this loop assumes Shown has
            // already run. Returning false lets the page close.
            foreach (var p in watchingParameters)
            {
                p.ParameterValueChangeEventHandler -= new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
            }
            return false;
        }

        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Changes to other devices are ignored; only the selected drive's change refreshes
            // IsOnline.
            if (devs.Contains(SelectedAmp))
            {
                UpdateIsEnableProperties();
            }
        }

        private void UpdateIsEnableProperties()
        {
            OnPropertyChanged(() => IsOnline);
        }

        /// <summary>
        /// プロパティ、コレクションクラスプロパティに格納している
        /// </summary>
        private void SetInitValue()
        {

            // A new list on each Shown; because the handler is removed before it is added below,
            // repeated Shown calls leave each parameter subscribed once.
            watchingParameters = new List<Parameter>();

            long prm_2_45 = 0;

            // Pr2.45 is read from the drive first; if that read fails the cached display value is
            // used, or 0 when it is absent.
            if (!SelectedAmp.ReadParameter(2, 45, out prm_2_45))
            {
                prm_2_45 = SelectedAmp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Assrotment == 2 && x.No == 45)?.Value ?? 0;
            }

            // A GetBitRangeValue(prm_2_45, 4, 2) result of at most 1 selects Pr0.3 as the gain
            // parameter, and any higher result selects Pr0.27.
            if (BitValueUtility.GetBitRangeValue(prm_2_45, 4, 2) <= 1)
            {
                FbGain = SelectedAmp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 3).FirstOrDefault();

            }
            else
            {
                FbGain = SelectedAmp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0 && x.No == 27).FirstOrDefault();
            }
            // All ten entries come from SettingParameters and must exist on the drive, because the
            // loop below dereferences each one.
            watchingParameters.Add(Pr_6_23);
            watchingParameters.Add(Pr_6_24);
            watchingParameters.Add(Pr_6_73);
            watchingParameters.Add(Pr_6_74);
            watchingParameters.Add(Pr_6_75);
            watchingParameters.Add(Pr_6_76);
            watchingParameters.Add(Pr_2_22);
            watchingParameters.Add(Pr_0_2);
            watchingParameters.Add(Pr_0_4);
            watchingParameters.Add(Pr_1_2);


            foreach (var p in watchingParameters)
            {
                p.ParameterValueChangeEventHandler -= new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
                p.ParameterValueChangeEventHandler += new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
            }
            // Only in simple-adjustment mode (Pr0.2 = 6) are the seven gain-dependent parameters
            // re-read from the drive; false and null skip this.
            if (IsSimpleAdjustment.HasValue)
            {
                if (IsSimpleAdjustment.Value)
                {
                    ReadParameterForFBGainChanged();
                }
            }


            // Notifications are raised after all lookups so the view reads the new drive's
            // parameters; the view's read of IsEnableProtectiveFunction can then cancel
            // auto-suppression.
            OnPropertyChanged(() => FbGain);
            OnPropertyChanged(() => FbGainValue);
            OnPropertyChanged(() => Pr_6_23);
            OnPropertyChanged(() => Pr_6_23Name);
            OnPropertyChanged(() => Pr_6_24);
            OnPropertyChanged(() => Pr_6_24Name);
            OnPropertyChanged(() => Pr_6_73);
            OnPropertyChanged(() => Pr_6_73Name);
            OnPropertyChanged(() => Pr_6_74);
            OnPropertyChanged(() => Pr_6_74Name);
            OnPropertyChanged(() => Pr_6_75);
            OnPropertyChanged(() => Pr_6_75Name);
            OnPropertyChanged(() => Pr_6_76);
            OnPropertyChanged(() => Pr_6_76Name);
            OnPropertyChanged(() => Pr_2_22);
            OnPropertyChanged(() => Pr_2_22Name);
            OnPropertyChanged(() => OscillationAutoSuppression);
            OnPropertyChanged(() => Pr_0_2);
            OnPropertyChanged(() => Pr_0_4);
            OnPropertyChanged(() => Pr_1_2);
            OnPropertyChanged(() => IsSimpleAdjustment);
            OnPropertyChanged(() => IsEnableProtectiveFunction);
        }

        /// <summary>
        /// ゲイン制限・振動検出設定ダイアログ表示
        /// </summary>
        private void ExecuteProtectiveFunctionCommand()
        {
            // The dialog edits copies of the drive's protection settings; they are copied back
            // only on OK, so cancelling leaves the drive object untouched.
            var dlg = new GainLimitDialogVm(selectedAmp)
            {
              IsEnableProtective =  SelectedAmp.IsEnableProtective,
              OscillationDetectionLevel =SelectedAmp.OscillationDetectionLevel

            };
            ParentPageVm.ShowDialogWindow(dlg);
            if (dlg.IsDialogOk)
            {
                SelectedAmp.IsEnableProtective = dlg.IsEnableProtective;
                SelectedAmp.OscillationDetectionLevel = dlg.OscillationDetectionLevel;

                // 値を更新して戻ってきたら 増幅を保護機能を開始してよい
                if (SelectedAmp.IsEnableProtective)
                {
                    // Enabling moves the state from 0 to 1 but leaves 1 or 2 as it is; disabling
                    // always resets it to 0.
                    if (OscillationAutoSuppression == 0)
                    {
                        OscillationAutoSuppression = 1;
                    }
                }
                else
                {
                    OscillationAutoSuppression = 0;
                }
            }
        }

        /// <summary>
        /// Writes one changed parameter to the drive's RAM and brings the page in line with what
        /// the drive stores. Being async void, callers get control back at the await and cannot
        /// observe its completion or exceptions; everything after it runs as a continuation.
        /// Connection polling stays paused for the whole write and is resumed on both the online
        /// and the offline path.
        /// </summary>
        private async void Param_PropertyChanged(Parameter param)
        {

            // The drive is captured once so the write, the read-back and both polling calls target
            // the same drive even if SelectedAmp changes during the await.
            var amp = SelectedAmp;
            // イベント削除
            PanatermManager.Instance.ChangeConnectionPolling(amp, false);
            // The handler detaches itself from this parameter while writing, so values assigned
            // during the read-back do not re-enter this method and start another write. It is
            // attached again at the end of the method on every path, except for FbGain, whose
            // writes come only from FbGainValue.
            param.ParameterValueChangeEventHandler -= new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);



            if (param != null && amp != null)
            {
                // The drive and its first child must both be online; otherwise nothing is written
                // and the offline error is shown.
                if (amp.IsOnline && amp.Childs[0].IsOnline)
                {

                    ParentPageVm.ShowSplash(Resources.MsgParameterWriting, null);
                    bool writeResult = false;
                    // The RAM write and read-back run on a thread-pool thread so the UI stays
                    // responsive behind the splash; writeResult is set inside the lambda and
                    // checked after the await.
                    await Task.Run(() =>
                    {
                        var s_t = DateTime.Now;
                        // 書き込み
                        writeResult = amp.WriteParameterToRAM(param.Assrotment, param.No, param.Value, true);
                        if (writeResult == false)
                        {
                            P7Log.Print(P7LogTypes.Abnormal, "WriteSettingsでエラー", 1);

                            // A failed write returns at once, with no read-back and no minimum
                            // splash delay; the error dialog further down reports it.
                            return false;
                        }

                        long prm_read;
                        // FbGain is read back after the await instead, where the value is compared
                        // with backupFbGain.
                        if (param != FbGain)
                        {
                            // The value the drive reports is copied into param and into the
                            // display and setting entries with the same Id, so both lists hold the
                            // stored value.
                            if (amp.ReadParameter(param.Assrotment, param.No, out prm_read))
                            {
                                param.Value = prm_read;
                                var displayParam = amp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == param.Id);
                                if (displayParam != null)
                                {
                                    displayParam.Value = param.Value;
                                }
                                var settingParam = amp.Childs[0].SettingParameters.FirstOrDefault(x => x.Id == param.Id);
                                if (settingParam != null)
                                {
                                    settingParam.Value = param.Value;
                                }
                            }
                        }
                        var elapsedTime = DateTime.Now - s_t;
                        // 最少時間
                        if (elapsedTime.TotalMilliseconds < MinShowLoadSplashTime)
                        {
                            // Example: if the write and read-back took 120 ms, the thread sleeps
                            // 380 ms, so the splash is visible for about 500 ms.
                            System.Threading.Thread.Sleep(MinShowLoadSplashTime - (int)elapsedTime.TotalMilliseconds);
                        }
                        return true;
                    });


                    // ポーリング再開
                    PanatermManager.Instance.ChangeConnectionPolling(amp, true);


                    // Polling resumes and the splash closes before the FbGain read-back below,
                    // which therefore runs without a splash.
                    ParentPageVm.CloseSplash();

                    // A gain read-back below backupFbGain while suppression is active moves the
                    // state to 2. Example: the user enters 500, so the FbGainValue setter stores
                    // backupFbGain = 500 and sets an active state to 1; the drive reports 400, 500
                    // > 400 gives state 2, and backupFbGain becomes 400.
                    if (param == FbGain)
                    {
                        long prm;
                        if (SelectedAmp.ReadParameter(param, out prm))
                        {
                            FbGain.Value = prm;
                            lock (lockFbGain)
                            {
                                if (backupFbGain > FbGain.Value && oscillationAutoSuppression > 0)
                                {
                                    // 揺れ信号出力していない状態（＝振動検出line1のときだと思う）でgainだけ減った
                                    // それでもう一度振動が起これば 状態線２になるので問題ない
                                    OscillationAutoSuppression = 2;
                                }
                                backupFbGain = FbGain.Value;
                                OnPropertyChanged(() => FbGainValue);
                            }
                        }
                        // Pr6.23, 6.24, 6.73 to 6.76 and 2.22 are re-read after every gain write
                        // attempt and announced to the view.
                        ReadParameterForFBGainChanged();

                        OnPropertyChanged(() => Pr_6_23);
                        OnPropertyChanged(() => Pr_6_24);
                        OnPropertyChanged(() => Pr_6_73);
                        OnPropertyChanged(() => Pr_6_74);
                        OnPropertyChanged(() => Pr_6_75);
                        OnPropertyChanged(() => Pr_6_76);
                        OnPropertyChanged(() => Pr_2_22);

                    }

                    // Pr6.32 feeds IsRecommendedNormalMode and
                    // IsRecommendedNormalModeWithVibrationControl, so a change to it makes the
                    // view re-evaluate protection availability.
                    if (param.Assrotment == 6 && param.No == 32)
                    {
                        OnPropertyChanged(() => IsEnableProtectiveFunction);
                    }

                    // Raised on the UI thread so the edited control shows the final value after
                    // the read-back.
                    System.Windows.Application.Current.Dispatcher.Invoke(() =>
                    {
                        param.ForceOnPropertyChanged();
                    });

                    // A failed write still goes through the FbGain refresh and
                    // ForceOnPropertyChanged above before this error appears.
                    if (writeResult == false)
                    {  
                        System.Windows.Application.Current.Dispatcher.Invoke(() =>
                        {
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam, System.Windows.Application.Current.MainWindow);
                        });
                    }
                }
                else
                {
                    // 例外）オフライン...
                    PanatermManager.Instance.ChangeConnectionPolling(amp, true);
                    // The offline path does not revert param's value; only the message tells the
                    // user that the drive was not written.
                    System.Windows.Application.Current.Dispatcher.Invoke(() =>
                    {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteByOffline, System.Windows.Application.Current.MainWindow);
                    });
                }
            }
            if (param != FbGain)
            {
                param.ParameterValueChangeEventHandler += new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
            }
        }

        /// <summary>
        /// Synchronously re-reads the seven gain-dependent parameters from SelectedAmp and copies
        /// each value into the matching display and setting entries by Id. The handler is removed
        /// around each assignment so the read-back does not start a write, and it is added again
        /// even when the read fails. Missing parameters are skipped, but SelectedAmp must be set.
        /// </summary>
        private void ReadParameterForFBGainChanged()
        {
            // ゲインか慣性を書き込んだ時に
            var amp = SelectedAmp;

            Parameter[] prms = new Parameter[] { Pr_6_23, Pr_6_24, Pr_6_73, Pr_6_74, Pr_6_75, Pr_6_76, Pr_2_22 };
            for (var i = 0; i < prms.Length; i++)
            {
                var prmrv = prms[i];
                if (prmrv != null)
                {
                    // イベント削除
                    prmrv.ParameterValueChangeEventHandler -= new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
                    
                    long prm_read;
                    if (amp.ReadParameter(prmrv.Assrotment, prmrv.No, out prm_read))
                    {
                        prmrv.Value = prm_read;
                        var displayParam = amp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == prmrv.Id);
                        if (displayParam != null)
                        {
                            displayParam.Value = prmrv.Value;
                        }
                        var settingParam = amp.Childs[0].SettingParameters.FirstOrDefault(x => x.Id == prmrv.Id);
                        if (settingParam != null)
                        {
                            settingParam.Value = prmrv.Value;
                        }
                    }

                    // イベント復活
                    prmrv.ParameterValueChangeEventHandler += new Parameter.ParameterValueChangeEvent(Param_PropertyChanged);
                }
            }
        }

        #endregion

        /// <summary>
        /// Clears protection on the drive object and resets the state to 0; the
        /// IsEnableProtectiveFunction getter calls it whenever its result is false.
        /// </summary>
        private void CancelOscillationAutoSuppression()
        {
            // 増幅を保護機能のtimerが動作していない状態でも保護機能オフにする
            if (SelectedAmp != null)
            {
                SelectedAmp.IsEnableProtective = false;
            }
            OscillationAutoSuppression = 0;
        }

        /// <summary>
        /// True when Pr6.32 has bit 7 set and GetBitRangeValue(value, 2, 2) equals 1; Pr6.32 must
        /// exist, since its value is read without a null check.
        /// </summary>
        private bool IsRecommendedNormalMode()
        {
            var parameter = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();

            // 通常(Normal)モードを推奨する場合
            return BitValueUtility.IsBitStand(parameter.Value, 7) && BitValueUtility.GetBitRangeValue(parameter.Value, 2, 2) == 1;
        }

        /// <summary>
        /// On an A6 drive the test is stricter: bits 7 and 8 set, the (2, 2) field 1 or 2, and the
        /// (9, 2) field non-zero, so field values 2 and 0 fail on the last test. Other drives use
        /// the same test as IsRecommendedNormalMode.
        /// </summary>
        private bool IsRecommendedNormalModeWithVibrationControl()
        {
            var parameter = SelectedAmp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
          
            var ret = false;
            if (SelectedAmp.IsA6)
            {
                var tuning_level_an_setting = BitValueUtility.GetBitRangeValue(parameter.Value, 2, 2);
                var casedion_setting = BitValueUtility.GetBitRangeValue(parameter.Value, 9, 2);

                ret = BitValueUtility.IsBitStand(parameter.Value, 7)
                && (tuning_level_an_setting == 1 || tuning_level_an_setting == 2)
                && BitValueUtility.IsBitStand(parameter.Value, 8) && (casedion_setting != 0);
            }
            else
            {
                ret = BitValueUtility.IsBitStand(parameter.Value, 7)
                && BitValueUtility.GetBitRangeValue(parameter.Value, 2, 2) == 1;
            }

            return ret;
        }
    }
}
