/*
 * Hosts the troubleshooting dialog for one servo amplifier: it owns the four tab view models,
 * decides which tabs are visible and keeps a shared TroubleShootingInfo that the pages read in
 * their Shown methods. Shown subscribes to PollingManager's Event_Every1sec and Closing
 * unsubscribes, so the refresh runs only while the dialog is open. Each refresh recomputes tab
 * visibility, copies the amplifier's lists for visible tabs into TroubleShootingInfo, raises
 * visibility notifications, then has the pages rebuild. While online the amplifier's data is
 * refreshed on the UI dispatcher; while disconnected outside offline mode the life-assessment rows
 * become placeholders.
 */
#region Using Directives

using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.TroubleShooting;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;
using SampleProject.Types.Enums;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

#endregion

namespace SampleProject.ViewModel.TroubleShooting
{
    public class TroubleShootingDialogVm : DialogVmBase
    {
        #region Fields

        /// <summary>
        /// The amplifier whose data the dialog shows; fixed for the dialog's lifetime and exposed
        /// to the pages as CurrentAmp.
        /// </summary>
        private readonly ServoAmp amp;
        private PageVmBase nonRotationCausePageVm;
        private PageVmBase lifeAssessmentPageVm;
        private PageVmBase connectionErrorPageVm;
        private PageVmBase safetyCheckErrorPageVm;

        /// <summary>
        /// Visibility flags written only by CheckTabVisibility and read by TrobleShootingInfoList
        /// and the Visibility properties; those properties are computed, so a changed flag reaches
        /// the screen only after an explicit OnPropertyChanged.
        /// </summary>
        private bool isVisSafetyCheckErrorInfo;
        private bool isVisConnectionErrorPage;
        private int selectedTabIndex;
        private bool isVisNonRotaionCause = true;
        private bool isVisLifeAssesment = true;

        #endregion

        #region　Properties

        /// <summary>
        /// 閉じるボタン
        /// </summary>
        public SolveRex.ViewModel.DelegateCommand CloseCommand { set; get; }

        /// <summary>
        /// ウィンドウタイトル
        /// </summary>
        public string Title { get { return Resources.Troubleshooting; } }

        /// <summary>
        /// Shared by all pages: they read its lists in Shown, and TrobleShootingInfoList overwrites
        /// them from the amplifier.
        /// </summary>
        public TroubleShootingInfo TroubleShootingInfo { set; get; }

        public int SelectedTabIndex
        {
            get { return selectedTabIndex; }

            set
            {
                // Skipping equal values avoids a needless change notification.
                if (selectedTabIndex == value)
                {
                    return;
                }

                selectedTabIndex = value;
                OnPropertyChanged("SelectedTabIndex");
            }
        }

        public PageVmBase NonRotationCausePageVm
        {
            get
            {
                return nonRotationCausePageVm;
            }

            set
            {
                nonRotationCausePageVm = value;
                OnPropertyChanged(() => NonRotationCausePageVm);
            }
        }

        public PageVmBase LifeAssessmentPageVm
        {
            get
            {
                return lifeAssessmentPageVm;
            }

            set
            {
                lifeAssessmentPageVm = value;
                OnPropertyChanged(() => LifeAssessmentPageVm);
            }
        }

        public PageVmBase ConnectionErrorPageVm
        {
            get
            {
                return connectionErrorPageVm;
            }

            set
            {
                connectionErrorPageVm = value;
                OnPropertyChanged(() => ConnectionErrorPageVm);
            }
        }

        public PageVmBase SafetyCheckErrorPageVm
        {
            get
            {
                return safetyCheckErrorPageVm;
            }

            set
            {
                safetyCheckErrorPageVm = value;
                OnPropertyChanged(() => SafetyCheckErrorPageVm);
            }
        }

        /// <summary>
        /// Collapsed rather than Hidden, so a hidden tab takes no layout space.
        /// </summary>
        public Visibility IsVisNonRotaionCause
        {
            get
            {
                return isVisNonRotaionCause ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        public Visibility IsVisLifeAssesment
        {
            get
            {
                return isVisLifeAssesment ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        public Visibility IsVisSafetyCheckErrorInfo
        {
            get
            {
                return isVisSafetyCheckErrorInfo ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        public Visibility IsVisConnectionErrorPage
        {
            get
            {
                return isVisConnectionErrorPage ? Visibility.Visible : Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Plain auto-properties with no notification; every writer raises OnPropertyChanged for
        /// them afterwards.
        /// </summary>
        public bool IsSelectNonRotaionCause { set; get; }

        public bool IsSelectLifeAssesment { set; get; }

        public ServoAmp CurrentAmp
        {
            get
            {
                return amp;
            }
        }

        #endregion

        #region Constructor

        public TroubleShootingDialogVm(ServoAmp amp)
        {
            this.amp = amp;

            CloseCommand = new SolveRex.ViewModel.DelegateCommand(ExecuteCloseCommand);

            nonRotationCausePageVm = new NonRotationCausePageVm(this);
            lifeAssessmentPageVm = new LifeAssessmentPageVm(this);
            ConnectionErrorPageVm = new ConnectionErrorPageVm(this);
            safetyCheckErrorPageVm = new SafetyCheckErrorPageVm(this);

            // Reassigning through the properties raises their change notifications for the view.
            NonRotationCausePageVm = nonRotationCausePageVm;
            LifeAssessmentPageVm = lifeAssessmentPageVm;
            SafetyCheckErrorPageVm = safetyCheckErrorPageVm;

            // Created after the pages; the non-rotation, life-assessment and safety-check page
            // constructors only store the dialog reference and read this object later in Shown.
            TroubleShootingInfo = new TroubleShootingInfo();
        }

        #endregion

        #region Public method

        public override void Shown()
        {

            // 一旦購読解除した後、再購読しないとイベントが重複して発生してしまう
            PollingManager.Instance.Event_Every1sec -= CheckTrobleShootingInfoList;
            PollingManager.Instance.Event_Every1sec += CheckTrobleShootingInfoList;

            // Visibility must be decided first, because TrobleShootingInfoList copies only the
            // lists of visible tabs and the pages then read those copies.
            CheckTabVisibility();

            TrobleShootingInfoList();

            OnPropertyChanged(() => IsVisNonRotaionCause);
            OnPropertyChanged(() => IsVisLifeAssesment);
            OnPropertyChanged(() => IsVisSafetyCheckErrorInfo);
            OnPropertyChanged(() => IsVisConnectionErrorPage);

            // Opens on the non-rotation tab when connected, otherwise on life assessment, the only
            // tab left visible.
            if (CheckOnlineAndNotUsbBPMode())
            {
                IsSelectNonRotaionCause = true;
                IsSelectLifeAssesment = false;
            }
            else
            {
                IsSelectNonRotaionCause = false;
                IsSelectLifeAssesment = true;
            }

            OnPropertyChanged(() => IsSelectNonRotaionCause);
            OnPropertyChanged(() => IsSelectLifeAssesment);
            NonRotationCausePageVm.Shown();
            LifeAssessmentPageVm.Shown();
            SafetyCheckErrorPageVm.Shown();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Detaching the handler stops the per-second refresh once the dialog closes; returns
            // false without other work.
            PollingManager.Instance.Event_Every1sec -= CheckTrobleShootingInfoList;
            return false;
        }

        #endregion

        #region Private method

        private void ExecuteCloseCommand()
        {
            CloseDialogWindow(this);
        }

        #region LinkageInformationPageVm
        private void CheckTabVisibility()
        {
            // 未接続 Life Assesment のみ表示
            if (CheckOnlineAndNotUsbBPMode())
            {
                isVisNonRotaionCause = true;
                isVisLifeAssesment = true;
                // Connection-error tab only when SeriesInfo.IsRTEXTypeServoAmp is true for the
                // amplifier's ProductNo; safety-check tab only in maker mode.
                isVisConnectionErrorPage = SeriesInfo.Instance.IsRTEXTypeServoAmp(amp.ProductNo);
                isVisSafetyCheckErrorInfo = WelvarexManager.Instance.IsMakerMode;
            }
            else
            {
                isVisNonRotaionCause = false;
                isVisLifeAssesment = true;
                isVisSafetyCheckErrorInfo = false;
                isVisConnectionErrorPage = false;

                // Moves the selection to life assessment, the one tab still visible here, and
                // notifies at once because this branch also runs on every polling tick.
                IsSelectNonRotaionCause = false;
                IsSelectLifeAssesment = true;
                OnPropertyChanged(() => IsSelectNonRotaionCause);
                OnPropertyChanged(() => IsSelectLifeAssesment);
            }
        }

        private void TrobleShootingInfoList()
        {
            // Without data from the amplifier nothing is assigned and TroubleShootingInfo keeps
            // its previous lists.
            if (amp.TroubleShootingInfo == null)
            {
                return;
            }

            // Lists of hidden tabs keep whatever was assigned to them last.
            if (isVisNonRotaionCause)
            {
                TroubleShootingInfo.NoRotationCauseInfo = amp.TroubleShootingInfo.NoRotationCauseInfo;
            }

            if (isVisSafetyCheckErrorInfo)
            {
                TroubleShootingInfo.SafetyCheckErrorInfo = amp.TroubleShootingInfo.SafetyCheckErrorInfo;
            }

            if (isVisLifeAssesment)
            {
                TroubleShootingInfo.LifeAssessmentInfo = amp.TroubleShootingInfo.LifeAssessmentInfo;
            }

            if (isVisConnectionErrorPage)
            {
                TroubleShootingInfo.ConnectionErrorInfo = amp.TroubleShootingInfo.ConnectionErrorInfo;
            }
        }

        private void CheckTrobleShootingInfoList(object sender, PollingEventArgs args)
        {
            // Runs on every tick, so tabs appear or disappear as the amplifier connects or drops.
            CheckTabVisibility();

            if (amp.IsOnline)
            {
                // Dispatcher.Invoke runs the update on the UI thread and waits for it, so the copy
                // below happens only after it finishes.
                System.Windows.Application.Current.Dispatcher.Invoke(() =>
                {

                    try
                    {
                        if (amp != null)
                        {
                            if (amp.IsOnline)
                            {
                                amp.UpdateTroubleShootingInfos();
                            }
                        }
                    }
                    catch (Exception e)
                    {
                        // A failure during the update is logged and swallowed; the rest of the
                        // tick still runs with whatever data the amplifier holds.
                        P7Log.Print(P7LogTypes.Exception, $"{e}:コマンド送信中の通信遮断によるエラー発生");
                    }
                });
            }
            else
            {
                // Disconnected but not in offline mode: the life-assessment tab gets placeholder
                // rows instead of stale values.
                if (amp.IsOfflineMode == false)
                {
                    // All-zero inputs, since there is no live data; only the rows matter, because
                    // every StringValue is overwritten with "-" below. If the lookup fails, the
                    // method returns and skips the copy, notifications and page refresh for this
                    // tick.
                    double[] datas = Enumerable.Repeat(0.0, 13).ToArray();
                    List<LifeAssessmentInfo> lifeAssessmentInfos;

                    if (!amp.GetLifeAssessmentInfoFromDB(datas.ToList(), out lifeAssessmentInfos))
                    {
                        return;
                    }

                    foreach (var info in lifeAssessmentInfos)
                    {
                        info.StringValue = "-";
                    }

                    amp.TroubleShootingInfo.LifeAssessmentInfo = lifeAssessmentInfos;
                }
            }

            // Copies the amplifier's lists using the visibility recomputed at the top of this
            // handler.
            TrobleShootingInfoList();

            OnPropertyChanged(() => IsVisNonRotaionCause);
            OnPropertyChanged(() => IsVisLifeAssesment);
            OnPropertyChanged(() => IsVisSafetyCheckErrorInfo);
            OnPropertyChanged(() => IsVisConnectionErrorPage);

            // Every page rebuilds its collection from the shared TroubleShootingInfo on each tick.
            NonRotationCausePageVm.Shown();
            LifeAssessmentPageVm.Shown();
            SafetyCheckErrorPageVm.Shown();
            ConnectionErrorPageVm.Shown();
        }
        /// <summary>
        /// Returns true only when the amplifier exists, is online, is not in offline mode and is
        /// not USB BP.
        /// </summary>
        private bool CheckOnlineAndNotUsbBPMode()
        {
            if (amp == null)
            {
                return false;
            }

            if (amp.IsOnline == false || amp.IsOfflineMode)
            {
                return false;
            }

            if (amp.IsUsbBP)
            {
                return false;
            }

            return true;
        }
        #endregion
        #endregion
    }
}
