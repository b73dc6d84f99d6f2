/*
 * Backs a page of servo-amplifier tuning settings. When the page is shown it picks the first
 * selected device that has child items, wraps a fixed set of that device's display parameters
 * (addressed by Assrotment and No) in new Parameter objects, and exposes them for binding together
 * with derived enable and visibility flags. Editing a wrapped parameter raises its change event,
 * which runs WriteParameter: polling is paused, a splash is shown, the value goes to the device
 * RAM (and also to ROM for 6-47), and the bound property is notified again. While the page is
 * shown, a one-second polling event re-reads every registered parameter from the device and raises
 * its notifications again. Most enable flags come from 3x8 delegate tables indexed by control mode
 * and RTAT mode, and some cells defer to bits of setting parameters 6-32 and 6-47.
 */
using SolveRex;
using Newtonsoft.Json;
using SampleProject.Model;
using SampleProject.Model.A7PostAutoTuning;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using static SolveRex.MessageDialog;
using static SampleProject.Model.ParameterSettings.Parameter;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// Implements IDeviceConnectionChanged so that connection changes can refresh IsOnline; all
    /// device-dependent state is built in Shown, not in the constructor.
    /// </summary>
    public class AdvancedPageVm : PageVmBase, IDeviceConnectionChanged
    {

        #region const/readonly

        /// <summary>
        /// スプラッシュ表示の最低時間(ms)
        /// </summary>
        private const int MinSplashTime = 500;
        #endregion

        #region fields

        /// <summary>
        /// 親のPageVm(スプラッシュ表示とクローズ要求用)
        /// </summary>
        private readonly PageVmBase parentPageVm;

        /// <summary>
        /// 更新時に行うアクションの辞書(パラメータも新規取得することは無い)
        /// </summary>
        private Dictionary<Parameter, Action> propertyUpdateActions;

        /// <summary>
        /// ServoAmp
        /// </summary>
        private ServoAmp amp;

        /// <summary>
        /// 速度変動抑圧のパラメータリスト
        /// </summary>
        private Parameter[] speedFluctuationParameters;

        /// <summary>
        /// 閉じる時にイベントを削除するパラメータのリスト
        /// </summary>
        private readonly List<Parameter> unLoadParameterList = new List<Parameter>();

        /// <summary>
        /// 左列のGridWidth
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        #endregion

        #region ctor

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AdvancedPageVm(PageVmBase parentPageVm)
        {
            // Only the parent is stored here; amp and every Parameter property stay null until
            // Shown runs, so until then the getters that check amp return false.
            this.parentPageVm = parentPageVm;
        }
        #endregion

        #region property
        public GridLength GridColWidthLeft { get => gridColWidthLeft;
            set
            {
                gridColWidthLeft = value;
                // Raised on every assignment, even when the width is unchanged.
                OnPropertyChanged(() => GridColWidthLeft);
            }
        }
        /// <summary>
        /// オンラインか
        /// </summary>
        public bool IsOnline => (amp?.IsOnline ?? false) && !(amp?.IsUsbBP ?? false);

        /// <summary>
        /// E-Seriesか
        /// </summary>
        public bool IsFamilyE7 => SeriesInfo.Instance.IsFamilyE7(amp.ProductNo);

        /// <summary>
        /// リニアドライバか
        /// </summary>
        public bool IsLinearAmp => SeriesInfo.Instance.IsLinearAmp(amp.ProductNo);

        /// <summary>
        /// 速度FFGain
        /// </summary>
        public Parameter SpeedFfGain { get; private set; }

        /// <summary>
        /// 速度FFFilter
        /// </summary>
        public Parameter SpeedFfFilter { get; private set; }

        /// <summary>
        /// トルクFFGain
        /// </summary>
        public Parameter TorqueFfGain { get; private set; }

        /// <summary>
        /// トルクFFFilter
        /// </summary>
        public Parameter TorqueFfFilter { get; private set; }

        /// <summary>
        /// FF比率設定enable
        /// </summary>
        public bool IsEnableFeedForwardRatio {
            get
            {
                // With no device selected the flag is false and the table is never consulted,
                // because the mode lookups need amp.
                if (amp == null) { return false; }
                // Setting parameter 6-32 is taken from the amp's SettingParameters list, not from
                // the wrappers held by this page; it is only dereferenced if a cell that runs
                // special is chosen.
                var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                // special is false only when GetBitRangeValue(…, 2, 2) equals 1 and bit 8 of 6-32
                // is also set; every other combination gives true.
                Func<bool> special = () => {
                    if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
                    {
                        if (BitValueUtility.IsBitStand(param632.Value, 8)) { return false; }
                    }
                    return true;
                };
                // Rows are control modes 0–2 and columns are RTAT modes 0–7, so a mode outside
                // those ranges throws IndexOutOfRangeException at the lookup. The cells are
                // delegates so that only the chosen cell is evaluated. For example, control mode 2
                // with RTAT mode 4 gives true, and control mode 0 with RTAT mode 6 runs special.
                Func<bool>[,] select = new Func<bool>[3,8]
                {
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>special(),()=>special() },
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>true,()=>special() },
                    {()=>true,()=>false,()=>false,()=>false,()=>true,()=>true,()=>false,()=>true }
                };
                // Both indices are read again on every get, so a notification raised after a mode
                // change selects the new cell.
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        
        /// <summary>
        /// 平衡オンオフ(電源電圧補償)
        /// </summary>
        public bool IsEnablePowerSupply {
            get
            {
                // Enabled whenever a device is selected; no mode or bit affects it.
                if (amp == null) { return false; }
                return true;
            }
        }
        #region 負荷変動抑圧
        /// <summary>
        /// 負荷変動抑圧 オンオフ
        /// </summary>
        public bool IsEnableLoadFluctuationSuppression {
            // Reads bit 1 (mask 2) of parameter 6-10; a missing parameter reads as off.
            get { return LoadFluctuationSuppression != null && BitValueUtility.IsBitStand(LoadFluctuationSuppression.Value, 1); }
            set
            {
                if (LoadFluctuationSuppression != null)
                {
                    // Only the one bit changes and all other bits are kept: with mask 2^1 = 2, a
                    // value of 8 becomes 10 when enabled, and 10 becomes 8 when disabled.
                    if (value) { LoadFluctuationSuppression.Value |= (long)Math.Pow(2, 1); }
                    else { LoadFluctuationSuppression.Value &= ~(long)Math.Pow(2, 1); }
                }
                // Notifies even when the parameter is missing and nothing changed, so the bound
                // control reads false again.
                OnPropertyChanged(() => IsEnableLoadFluctuationSuppression);
            }
        }
        /// <summary>
        /// 負荷変動抑制 自動調整モード
        /// </summary>
        public bool IsAutoAdjustmentLoadFluctuationSuppression {
            // Same pattern on bit 14 (mask 16384) of parameter 6-10, so both checkboxes edit one
            // stored value.
            get { return LoadFluctuationSuppression != null && BitValueUtility.IsBitStand(LoadFluctuationSuppression.Value, 14); }
            set
            {
                if (LoadFluctuationSuppression != null)
                {
                    // Example: a value of 2 becomes 16386 when this bit is set, and clearing it
                    // gives 2 again.
                    if (value) { LoadFluctuationSuppression.Value |= (long)Math.Pow(2, 14); }
                    else { LoadFluctuationSuppression.Value &= ~(long)Math.Pow(2, 14); }
                }
                OnPropertyChanged(() => IsAutoAdjustmentLoadFluctuationSuppression);
            }
        }

        /// <summary>
        /// 負荷変動抑圧設定
        /// </summary>
        public Parameter LoadFluctuationSuppression { get; private set; }

        /// <summary>
        /// 負荷変動抑圧ゲイン
        /// </summary>
        public Parameter LoadFluctuationGain { get; private set; }

        /// <summary>
        /// 負荷変動抑圧フィルタ
        /// </summary>
        public Parameter LoadFluctuationFilter { get; private set; }

        /// <summary>
        /// 負荷変動抑圧同定フィルタ
        /// </summary>
        public Parameter LoadEstimationFilter { get; private set; }


        /// <summary>
        /// トルク補償周波数1
        /// </summary>
        public Parameter TorqueCompensationFrequency1 { get; private set; }
        /// <summary>
        /// トルク補償周波数2
        /// </summary>
        public Parameter TorqueCompensationFrequency2 { get; private set; }


        /// <summary>
        /// 負荷変動抑制同定回数
        /// </summary>
        public Parameter LoadEstimationCount { get; private set; }




        /// <summary>
        /// 負荷変動抑圧の表示有無
        /// </summary>
        public bool IsEnableLoadFluctuation
        {
            get {
                if (amp == null) { return false; }
                // Visible only while bit 14 of setting parameter 6-47 is clear. This is the same
                // bit of 6-47 that IsEnableProcess edits through QuadrantProcessEnable, but here
                // it is read from the SettingParameters list. 6-47 must be present there.
                return !BitValueUtility.IsBitStand(amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault().Value, 14);
            }
        }

        /// <summary>
        /// 負荷変動抑圧設定の有効性(使用可)
        /// </summary>
        public bool IsEnableLoadFluctuationSuppression2
        {
            get
            {
                if (amp == null) { return false; }
                
                // Every cell is true except control mode 2 with RTAT mode 6, so the flag differs
                // from a plain device check only in that one combination.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true },
                    {()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true },
                    {()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>false,()=>true },
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct,rtatMode]();
            }
        }
        /// <summary>
        /// 負荷変動抑圧Gain/Filter/同定回数の有効性(使用可)
        /// </summary>
        public bool IsEnableLoadFluctuationGainFilterCount
        {
            get
            {
                if (amp == null) { return false; }
                // Both setting parameters are fetched up front but only dereferenced inside the
                // delegates that need them.
                var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                var param647 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault();
                // special is false whenever bit 14 of 6-47 is set.
                Func<bool> special = () => {
                    if (BitValueUtility.IsBitStand(param647.Value, 14)) { return false; }
                    return true;
                };
                // special2 is false only when bit 14 of 6-47 and bit 7 of 6-32 are both set and
                // the 6-32 bit range (2, 2) equals 1. It is narrower than special, so bit 14 set
                // on its own keeps it true.
                Func<bool> special2 = () => {
                    if (BitValueUtility.IsBitStand(param647.Value, 14))
                    {
                        if(BitValueUtility.IsBitStand(param632.Value, 7))
                        {
                            if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
                            {
                                return false;
                            }
                        }
                    }
                    return true;
                };
                // Here RTAT mode 7 follows 6-47 in every control mode, and control mode 0 with
                // RTAT mode 6 uses special2. Example: control mode 1, RTAT mode 7 and 6-47 with
                // bit 14 set give false.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>special2(),()=>special() },
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>false,()=>special() },
                    {()=>true,()=>false,()=>false,()=>false,()=>true,()=>true,()=>false,()=>special() }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        /// <summary>
        /// 負荷変動抑圧フィルタの有効化
        /// </summary>
        public bool IsEnableLoadFluctuationFilter { 
            get 
            {
                if (amp == null) { return false; }
                var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                var param647 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault();
                Func<bool> special = () => {
                    if (BitValueUtility.IsBitStand(param647.Value, 14)) { return false; }
                    return true;
                };
                Func<bool> special2 = () => {
                    if (BitValueUtility.IsBitStand(param647.Value, 14))
                    {
                        if (BitValueUtility.IsBitStand(param632.Value, 7))
                        {
                            if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
                            {
                                return false;
                            }
                        }
                    }
                    return true;
                };
                // Unlike the gain/filter/count table, RTAT modes 1–4 follow special instead of
                // being fixed to false, so the filter stays editable in those modes while bit 14
                // of 6-47 is clear. In control mode 2, RTAT mode 4 is always true and RTAT mode 6
                // always false.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>special(),()=>special(),()=>special(),()=>special(),()=>true,()=>special2(),()=>special() },
                    {()=>true,()=>special(),()=>special(),()=>special(),()=>special(),()=>true,()=>special(),()=>special() },
                    {()=>true,()=>special(),()=>special(),()=>special(),()=>true,()=>true,()=>false,()=>special() }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        #endregion//負荷変動抑圧

        #region トルク補正
        /// <summary>
        /// トルク補正有効
        /// </summary>
        public bool IsEnableTorqueCompensation { 
            get 
            {
                if (amp == null) { return false; }
                // special is the only cell here that depends on the device model: control mode 1
                // with RTAT mode 6 is enabled only on non-A6 amplifiers.
                Func<bool> special = () => { return !amp.IsA6; };
                // Row 0 enables only RTAT modes 0 and 5; row 2 also enables 4 and 7.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>false,()=>false },
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>special(),()=>false },
                    {()=>true,()=>false,()=>false,()=>false,()=>true,()=>true,()=>false,()=>true }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            } 
        }
        #endregion


        #region カレントレスポンス
        /// <summary>
        /// カレントループゲイン
        /// </summary>
        public Parameter CurrentLoopGainResponse {  get; private set; }

        /// <summary>
        /// カレント制御FF(Current FeedBack)
        /// </summary>
        public Parameter CurrentFeedForwardResponse {  get; private set; }

        /// <summary>
        /// FFの表示有無(A6以外で表示)
        /// </summary>
        public Visibility FeedforwardVisibility => !amp.IsA6 ? Visibility.Visible : Visibility.Collapsed;




        #endregion//カレントレスポンス

        #region ゲイン切り換え

        /// <summary>
        /// ゲイン切り替え
        /// </summary>
        public Parameter FirstPositionLoopGain { get; private set; }
        public Parameter FirstSpeedLoopGain { get; private set; }
        public Parameter FirstSpeedIntegralTimeConstant { get; private set; }
        public Parameter FirstTorqueFilter { get; private set; }

        /// <summary>
        /// The second gain set and the switching conditions come from assrotment 1, Nos 5–7, 9 and
        /// 14–19, filled by SetGainSwitchProperty.
        /// </summary>
        public Parameter SecondPositionLoopGain { get; private set; }
        public Parameter SecondSpeedLoopGain { get; private set; }
        public Parameter SecondSpeedIntegralTimeConstant { get; private set; }
        public Parameter SecondTorqueFilter { get; private set; }

        public Parameter SecondGainSetting { get; private set; }
        public Parameter PositionControlSwitchingMode { get; private set; }
        public Parameter PositionControlSwitchingDelayTime { get; private set; }
        public Parameter PositionControlSwitchingLevel { get; private set; }
        public Parameter PositionControlSwitchingHysteresis { get; private set; }
        public Parameter PositionControlSwitchingTime { get; private set; }


        /// <summary>
        /// 3rdPositionGain
        /// </summary>
        public Parameter ThirdPositionGainEnableTime { get; private set; }
        /// <summary>
        /// Together with ThirdPositionGainEnableTime, this comes from assrotment 6 (Nos 5 and 6),
        /// not from assrotment 1 like the other gain settings.
        /// </summary>
        public Parameter ThirdPositionGainRate { get; private set; }




        /// <summary>
        /// ゲイン切り替え有効性
        /// </summary>
        public bool IsEnableGainSwitching
        {
            get
            {
                if (amp == null) { return false; }
                // The inline cells below test bit 8 of 6-32 before the (2, 2) range. The nesting
                // order does not change the result: a cell is false only when both hold.
                var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                // Control mode 1 with RTAT mode 6 depends on the amplifier being non-A6 instead of
                // on 6-32. Example: control mode 0, RTAT mode 7, and 6-32 with bit 8 set and range
                // (2, 2) equal to 1 give false.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=> { if (BitValueUtility.IsBitStand(param632.Value, 8)) { if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1) { return false; } } return true; } ,()=> { if (BitValueUtility.IsBitStand(param632.Value, 8)) { if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1) { return false; } } return true; } },
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=> !amp.IsA6 ,()=> { if (BitValueUtility.IsBitStand(param632.Value, 8)) { if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1) { return false; } } return true; } },
                    {()=>true,()=>false,()=>false,()=>false,()=>true,()=>true,()=>false,()=>true }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        /// <summary>
        /// ゲイン切り替え有効性
        /// </summary>
        public bool IsEnableGainSwitching2
        {
            get
            {
                if (amp == null) { return false; }
                // Cells that are not constant use IsGainSwitchingModeEnabled, which checks the
                // 6-32 range (9, 2) instead of bit 8. Control mode 1 with RTAT mode 6 is always
                // true in this table.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>IsGainSwitchingModeEnabled(),()=>IsGainSwitchingModeEnabled() },
                    {()=>true,()=>false,()=>false,()=>false,()=>false,()=>true,()=>true,()=>IsGainSwitchingModeEnabled() },
                    {()=>true,()=>false,()=>false,()=>false,()=>true,()=>true,()=>false,()=>true }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        /// <summary>
        /// 第3ゲイン設定有効性
        /// </summary>
        public bool IsEnableThirdPositionGain
        {
            get
            {
                if (amp == null) { return false; }
                // Control modes 0 and 2 enable RTAT modes 0–5 outright, and control mode 2 enables
                // every mode. In control mode 1, RTAT modes 0–3 are enabled only on A6 amplifiers.
                // RTAT mode 6 skips the 6-32 check on A6 amplifiers; mode 7 always applies it.
                Func<bool>[,] select = new Func<bool>[3, 8]
                {
                    {()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>IsThirdGainModeEnabledExceptA6(),()=>IsThirdGainModeEnabled() },
                    {()=>IsA6Amp(),()=>IsA6Amp(),()=>IsA6Amp(),()=>IsA6Amp(),()=>true,()=>true,()=>IsThirdGainModeEnabledExceptA6(),()=>IsThirdGainModeEnabled() },
                    {()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true,()=>true }
                };
                int rtatMode = GetRtatMode();
                int ct = (int)A7PostAutoTuningModel.GetControlMode(amp);
                return select[ct, rtatMode]();
            }
        }
        #endregion

        #region 象限誤差

        /// <summary>
        /// Collapsed on E7-family amplifiers; amp must be set because IsFamilyE7 reads its
        /// ProductNo.
        /// </summary>
        public Visibility VisibleProcess => IsFamilyE7 ? Visibility.Collapsed : Visibility.Visible;
        /// <summary>
        /// 象限処理 オンオフ
        /// </summary>
        public bool IsEnableProcess
        {
            // Reads bit 14 (mask 16384) of the wrapped copy of 6-47, the same bit that
            // IsEnableLoadFluctuation reads from the setting list. After a successful RAM write,
            // WriteParameter also writes a change to 6-47 to ROM.
            get { return QuadrantProcessEnable != null && BitValueUtility.IsBitStand(QuadrantProcessEnable.Value, 14); }
            set
            {
                if (QuadrantProcessEnable != null)
                {
                    if (value) { QuadrantProcessEnable.Value |= (long)Math.Pow(2, 14); }
                    else { QuadrantProcessEnable.Value &= ~(long)Math.Pow(2, 14); }
                }
                // Notifies even when QuadrantProcessEnable is missing, so the bound control reads
                // false again.
                OnPropertyChanged(() => IsEnableProcess);
            }
        }
        /// <summary>
        /// 象限誤差補正の有効性
        /// </summary>
        public bool IsEnablEquadrantProcess
        {
            get
            {
                // Enabled whenever a device is selected.
                if (amp == null) { return false; }
                return true;
            }
        }
        /// <summary>
        /// 象限誤差補正制御
        /// </summary>
        public Parameter QuadrantProcessEnable { get; private set; }

        /// <summary>
        /// 象限処理 HPF
        /// </summary>
        public bool IsEnableProcessHpfClear
        {
            // Reads bit 1 (mask 2) of parameter 6-97; a missing parameter reads as off.
            get { return QuadrantProcessHpfClearEnable != null && BitValueUtility.IsBitStand(QuadrantProcessHpfClearEnable.Value, 1); }
            set
            {
                if (QuadrantProcessHpfClearEnable != null)
                {
                    if (value) { QuadrantProcessHpfClearEnable.Value |= (long)Math.Pow(2, 1); }
                    else { QuadrantProcessHpfClearEnable.Value &= ~(long)Math.Pow(2, 1); }
                }
                OnPropertyChanged(() => IsEnableProcessHpfClear);
            }
        }
        /// <summary>
        /// 象限誤差HPF
        /// </summary>
        public Parameter QuadrantProcessHpfClearEnable { get; private set; }

        /// <summary>
        /// The correction amounts, the delay and the two filters come from assrotment 5, Nos 45–49,
        /// while the two switches above come from assrotment 6.
        /// </summary>
        public Parameter QuadrantProcessPositiveCorrection { get; private set; } 
        public Parameter QuadrantProcessNegativeCorrection { get; private set; }
        public Parameter QuadrantProcessDelayTime { get; private set; }
        public Parameter QuadrantProcessFilterL { get; private set; }
        public Parameter QuadrantProcessFilterH { get; private set; }


        #endregion//象限誤差

        #region ハイブリッド制振処理
        /// <summary>
        /// ハイブリッド制振ゲイン
        /// </summary>
        public Parameter HybridDampingGain { get; private set; }

        /// <summary>
        /// ハイブリッド制振フィルタ
        /// </summary>
        public Parameter HybridDampingFilter { get; private set; }


                  

        public Visibility IsVisibleHybred
        {
            get
            {
                // Collapsed for E7-family or linear amplifiers; both checks read amp.ProductNo, so
                // amp must be set.
                if (IsFamilyE7 || IsLinearAmp) { return Visibility.Collapsed; }
                return Visibility.Visible;
            }
        }
        /// <summary>
        /// ハイブリッド制振有効性
        /// </summary>
        public bool IsEnableHybrid
        {
            get
            {
                // Enabled whenever a device is selected.
                if (amp == null) { return false; }
                return true;
            }
        }




        #endregion

        #region 速度変動抑圧機能
        /// <summary>
        /// 速度変動抑圧機能の表示
        /// </summary>
        public bool SpeedFluctuationSuppressionVisible =>
            HasAllSpeedFluctuationSuppressionParameters() && IsSpeedFluctuationSuppressionManufacturerUse();

        /// <summary>
        /// 共振周波数1
        /// </summary>
        public Parameter SpeedFluctuationSuppressionFrequency1st { get; private set; }

        /// <summary>
        /// 速度変動抑圧機能ゲイン1
        /// </summary>
        public Parameter SpeedFluctuationSuppressionGain1st { get; private set; }

        /// <summary>
        /// 速度変動抑圧機能ダンピングゲイン1
        /// </summary>
        public Parameter SpeedFluctuationSuppressionDampingRatio1st { get; private set; }

        /// <summary>
        /// 共振周波数2
        /// </summary>
        public Parameter SpeedFluctuationSuppressionFrequency2nd { get; private set; }

        /// <summary>
        /// 速度変動抑圧機能ゲイン2
        /// </summary>
        public Parameter SpeedFluctuationSuppressionGain2nd { get; private set; }

        /// <summary>
        /// 速度変動抑圧機能ダンピングゲイン2
        /// </summary>
        public Parameter SpeedFluctuationSuppressionDampingRatio2nd { get; private set; }
        #endregion

        #endregion

        #region メソッド
        /// <summary>
        /// 閉じる
        /// </summary>
        /// <returns></returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Detaches WriteParameter from every wrapper that GetParameter tracked, so later edits
            // to these objects no longer reach the device.
            foreach (var c in unLoadParameterList)
            {
                c.ParameterValueChangeEventHandler -= WriteParameter;
            }
            // Cleared so that a later Shown starts with an empty tracking list.
            unLoadParameterList.Clear();
            // Stops the one-second re-read; Shown subscribes again.
            PollingManager.Instance.Event_Every1sec -= SyncReadParamters;
            // closeReason is not consulted: the same cleanup runs for every reason and the result
            // is always false.
            return false;
        }
        
        /// <summary>
        /// 表示時
        /// </summary>
        public override void Shown()
        {
            // Emptied before InitParameters refills it through GetParameter.
            unLoadParameterList.Clear();
            // Takes the first device that is both selected and has children; if none qualifies,
            // amp is null and InitParameters clears all properties.
            amp = WelvarexManager.Instance.EditDevices.Where(d => d.IsSelected && d.HasChildrenItem).FirstOrDefault();
            //パラメータ
            InitParameters();
            // Runs after InitParameters because the dictionary is keyed on the wrappers just
            // created. The UpdateAllProperty call inside InitParameters therefore still sees the
            // dictionary from the previous Shown, or none on the first one.
            InitializePropertyUpdateActions();
            // Removing the handler before adding it keeps a single subscription when Shown runs
            // again without Closing in between.
            PollingManager.Instance.Event_Every1sec -= SyncReadParamters;
            PollingManager.Instance.Event_Every1sec += SyncReadParamters;
        }

        /// <summary>
        /// デバイス接続状態変更時
        /// </summary>
        /// <param name="devs">接続状態が変わったデバイス</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Only IsOnline is notified again; the parameter wrappers and enable flags are not
            // rebuilt when the connection changes.
            if (devs.Contains(amp))
            {
                OnPropertyChanged(() => IsOnline);
            }
        }

        /// <summary>
        /// すべてのパラメーターを初期化する
        /// </summary>
        private void InitParameters()
        {
            if (amp == null)
            {
                // With no device, every Parameter property is set to null and notifications still
                // go out so that bindings clear.
                SetNullAllProperty();
                UpdateAllProperty();
                OnPropertyChanged(() => IsOnline);
                return;
            }
            //フィードフォワード
            SetFeedforwardProperty();
            //負荷変動抑圧
            SetLoadFluctuatio();
            //カレントレスポンス
            SetCurrentResponseProperty();
            //ゲイン切り替え
            SetGainSwitchProperty();
            //象限処理
            SetQuadrantProcessProperty();
            //ハイブリット
            SetHybridProcessProperty();
            //速度変動抑圧
            SetSpeedFluctuationProperty();
            // Must follow SetSpeedFluctuationProperty, because the array captures the six property
            // values as they are at this point.
            InitSpeedFluctuationParameters();

            //一括で更新(各プロパティーの通知)
            UpdateAllProperty();
            OnPropertyChanged(() => IsOnline);
        }
        
        /// <summary>
        /// 全ての変数にnullを設定する
        /// </summary>
        private void SetNullAllProperty()
        {
            // Resets every Parameter property that the Set…Property methods assign;
            // speedFluctuationParameters is left as it was.
            SpeedFfGain = null;
            SpeedFfFilter = null;
            TorqueFfGain = null;
            TorqueFfFilter = null;
            LoadFluctuationSuppression = null;
            LoadFluctuationGain = null;
            LoadFluctuationFilter = null;
            LoadEstimationFilter = null;
            TorqueCompensationFrequency1 = null;
            TorqueCompensationFrequency2 = null;
            LoadEstimationCount = null;
            CurrentLoopGainResponse = null;
            CurrentFeedForwardResponse = null;
            FirstPositionLoopGain = null;
            FirstSpeedLoopGain = null;
            FirstSpeedIntegralTimeConstant = null;
            FirstTorqueFilter = null;
            SecondPositionLoopGain = null;
            SecondSpeedLoopGain = null;
            SecondSpeedIntegralTimeConstant = null;
            SecondTorqueFilter = null;
            SecondGainSetting = null;
            PositionControlSwitchingMode = null;
            PositionControlSwitchingDelayTime = null;
            PositionControlSwitchingLevel = null;
            PositionControlSwitchingHysteresis = null;
            PositionControlSwitchingTime = null;
            ThirdPositionGainEnableTime = null;
            ThirdPositionGainRate = null;
            QuadrantProcessEnable = null;
            QuadrantProcessHpfClearEnable = null;
            QuadrantProcessPositiveCorrection = null;
            QuadrantProcessNegativeCorrection = null;
            QuadrantProcessDelayTime = null;
            QuadrantProcessFilterL = null;
            QuadrantProcessFilterH = null;
            HybridDampingGain = null;
            HybridDampingFilter = null;
            SpeedFluctuationSuppressionFrequency1st = null;
            SpeedFluctuationSuppressionGain1st = null;
            SpeedFluctuationSuppressionDampingRatio1st = null;
            SpeedFluctuationSuppressionFrequency2nd = null;
            SpeedFluctuationSuppressionGain2nd = null;
            SpeedFluctuationSuppressionDampingRatio2nd = null;
        }

        /// <summary>
        /// Feed-forward gains and filters: assrotment 1, Nos 10–13.
        /// </summary>
        private void SetFeedforwardProperty()
        {
            SpeedFfGain = GetParameter(1, 10);
            SpeedFfFilter = GetParameter(1, 11);
            TorqueFfGain = GetParameter(1, 12);
            TorqueFfFilter = GetParameter(1, 13);
        }

        /// <summary>
        /// Load fluctuation suppression: assrotment 6, Nos 10, 23, 24 and 73–76. A number the
        /// device does not list yields null, and AddPropertyUpdateAction later skips it.
        /// </summary>
        private void SetLoadFluctuatio()
        {
            LoadFluctuationSuppression = GetParameter(6, 10);
            LoadFluctuationGain = GetParameter(6, 23);
            LoadFluctuationFilter = GetParameter(6, 24);
            LoadEstimationFilter = GetParameter(6, 73);
            TorqueCompensationFrequency1 = GetParameter(6, 74);
            TorqueCompensationFrequency2 = GetParameter(6, 75);
            LoadEstimationCount = GetParameter(6, 76);
        }

        /// <summary>
        /// Current response: assrotment 6, Nos 11 and 121.
        /// </summary>
        private void SetCurrentResponseProperty()
        {
            CurrentLoopGainResponse = GetParameter(6, 11);
            CurrentFeedForwardResponse = GetParameter(6, 121);
        }

        /// <summary>
        /// First and second gain sets and switching conditions from assrotment 1, plus the third
        /// position gain pair from assrotment 6, Nos 5 and 6.
        /// </summary>
        private void SetGainSwitchProperty()
        {
            FirstPositionLoopGain = GetParameter(1, 0);
            FirstSpeedLoopGain = GetParameter(1, 1);
            FirstSpeedIntegralTimeConstant = GetParameter(1, 2);
            FirstTorqueFilter = GetParameter(1, 4);
            SecondPositionLoopGain = GetParameter(1, 5);
            SecondSpeedLoopGain = GetParameter(1, 6);
            SecondSpeedIntegralTimeConstant = GetParameter(1, 7);
            SecondTorqueFilter = GetParameter(1, 9);
            SecondGainSetting = GetParameter(1, 14);
            PositionControlSwitchingMode = GetParameter(1, 15);
            PositionControlSwitchingDelayTime = GetParameter(1, 16);
            PositionControlSwitchingLevel = GetParameter(1, 17);
            PositionControlSwitchingHysteresis = GetParameter(1, 18);
            PositionControlSwitchingTime = GetParameter(1, 19);
            ThirdPositionGainEnableTime = GetParameter(6, 5);
            ThirdPositionGainRate = GetParameter(6, 6);
        }

        private void SetQuadrantProcessProperty()
        {
            // 6-47 is the one parameter whose successful write also goes to ROM in WriteParameter.
            QuadrantProcessEnable = GetParameter(6, 47);
            QuadrantProcessHpfClearEnable = GetParameter(6, 97);
            QuadrantProcessPositiveCorrection = GetParameter(5, 45);
            QuadrantProcessNegativeCorrection = GetParameter(5, 46);
            QuadrantProcessDelayTime = GetParameter(5, 47);
            QuadrantProcessFilterL = GetParameter(5, 48);
            QuadrantProcessFilterH = GetParameter(5, 49);

        }
        /// <summary>
        /// Hybrid damping: assrotment 6, Nos 34 and 35.
        /// </summary>
        private void SetHybridProcessProperty()
        {
            HybridDampingGain = GetParameter(6, 34);
            HybridDampingFilter = GetParameter(6, 35);
        }

        /// <summary>
        /// Speed fluctuation suppression: assrotment 2, Nos 94–99, the first set followed by the
        /// second.
        /// </summary>
        private void SetSpeedFluctuationProperty()
        {
            SpeedFluctuationSuppressionFrequency1st = GetParameter(2, 94);
            SpeedFluctuationSuppressionGain1st = GetParameter(2, 95);
            SpeedFluctuationSuppressionDampingRatio1st = GetParameter(2, 96);
            SpeedFluctuationSuppressionFrequency2nd = GetParameter(2, 97);
            SpeedFluctuationSuppressionGain2nd = GetParameter(2, 98);
            SpeedFluctuationSuppressionDampingRatio2nd = GetParameter(2, 99);
        }

        private void InitSpeedFluctuationParameters()
        {
            // Fixed order of frequency, gain and damping for the first set, then the second. Both
            // the null check and the manufacturer-use check used by
            // SpeedFluctuationSuppressionVisible run over this array.
            speedFluctuationParameters = new[]
            {
                SpeedFluctuationSuppressionFrequency1st,
                SpeedFluctuationSuppressionGain1st,
                SpeedFluctuationSuppressionDampingRatio1st,
                SpeedFluctuationSuppressionFrequency2nd,
                SpeedFluctuationSuppressionGain2nd,
                SpeedFluctuationSuppressionDampingRatio2nd
            };
        }

        /// <summary>
        /// 指定パラメーターを取得する。
        /// </summary>
        /// <param name="assrotment"></param>
        /// <param name="no"></param>
        /// <returns></returns>
        private Parameter GetParameter(int assrotment, int no, bool isNeedWatch = true)
        {
            // Looks the parameter up in the first child's DisplayParameters. With amp null, the
            // conditional access yields null and the method returns null.
            var source = amp?.Childs[0].DisplayParameters.FirstOrDefault(p => p.Assrotment == assrotment && p.No == no);
            if (source != null)
            {
                // A new Parameter is built from the source on every call. The page's properties,
                // the dictionary keys and the tracking list all refer to this new object, not to
                // the entry in DisplayParameters.
                var param = new Parameter(source, false, true);
                // isNeedWatch defaults to true; with false, the wrapper is returned unsubscribed
                // and untracked, so edits to it never reach WriteParameter.
                if (isNeedWatch)
                {
                    // Unsubscribing before subscribing keeps exactly one WriteParameter handler on
                    // this object.
                    param.ParameterValueChangeEventHandler -= WriteParameter;
                    param.ParameterValueChangeEventHandler += WriteParameter;
                    // Compared by reference; Closing walks this list to detach the handler.
                    if (!unLoadParameterList.Any(p => p == param))
                    {
                        unLoadParameterList.Add(param);
                    }
                }
                return param;
            }
            return null;
        }

        /// <summary>
        /// パラメータを書き込む
        /// </summary>
        /// <param name="parameter"></param>
        private async void WriteParameter(Parameter parameter)
        {
            // A null parameter is ignored before polling is touched, so polling is paused only for
            // an actual write.
            if (parameter == null) { return; }
            //通信を切る
            WelvarexManager.Instance.ChangeConnectionPolling(amp, false);
            //スプラッシュ表示
            parentPageVm.ShowSplash(Resources.MsgParameterWriting, null);
            // The RAM write runs on a worker thread; timeStatu is true only if WriteParameterToRAM
            // succeeded.
            var timeStatu = await Task.Run(() =>
            {
                var st = System.DateTime.Now;
                if (!amp.WriteParameterToRAM(parameter.Assrotment, parameter.No, parameter.Value, true))
                {
                    P7Log.Print(P7LogTypes.Abnormal, "WriteSettingsでエラー");
                    return false;
                }
                var dt = System.DateTime.Now - st;
                // Pads short successful writes to MinSplashTime: a write that took 120 ms sleeps a
                // further 380 ms, so the splash stays up for at least 500 ms. A failed write
                // returns before this point, without padding.
                if (dt.TotalMilliseconds < MinSplashTime)
                {
                    System.Threading.Thread.Sleep(MinSplashTime - (int)dt.TotalMilliseconds);
                }
                return true;
            });
            // Notifies the bound property again, together with any extra flags registered for this
            // parameter, whether or not the write succeeded.
            UpdateProperty(parameter);
            //スプラッシュ非表示
            parentPageVm.CloseSplash();
            if (!timeStatu)
            {
                // Dialogs are marshalled to the UI dispatcher with Invoke.
                Application.Current.Dispatcher.Invoke(() => MessageDialog.ShowDialog(MessageTypes.OK, Resources.MsgErrorWriteRam, Application.Current.MainWindow));
            }
            else //書き込み成功
            {
                // Only 6-47 also goes to ROM after a successful RAM write; if that succeeds, a
                // power-supply message is shown.
                if (parameter.Assrotment == 6 && parameter.No == 47)//特定パラメータの場合は再起動メッセージを表示する
                {
                    if (amp.WriteParameterToROMSingle(parameter))
                    {
                        Application.Current.Dispatcher.Invoke(
                            () => MessageDialog.ShowDialog(MessageTypes.OK, Resources.MsgNeedReintroductionPowerSupply, Application.Current.MainWindow));
                    }
                    else
                    {
                        //失敗した場合のみ値を元に戻す
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            // The property is notified again on the UI thread before the EEPROM
                            // error dialog.
                            UpdateProperty(parameter);
                            MessageDialog.ShowDialog(MessageTypes.OK, Resources.MsgErrorWriteEepromSingle, Application.Current.MainWindow);
                        });
                    }
                }
            }
            
            //通信復帰
            WelvarexManager.Instance.ChangeConnectionPolling(amp, true);
        }
        /// <summary>
        /// 設定パラメータに格納されているRTATモードを取得
        /// </summary>
        /// <returns></returns>
        private int GetRtatMode()
        {
            // The setting with Assrotment 0 and No 2 is cast to int and used as the column in
            // every enable table, so it must exist and lie in 0–7.
            return (int)amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 0 && x.No == 2).FirstOrDefault().Value;
        }
        #endregion

        #region パラメータ一括更新用辞書関連
        /// <summary>
        /// パラメーター更新アクション辞書を初期化する
        /// </summary>
        private void InitializePropertyUpdateActions()
        {
            // Rebuilt from scratch on every Shown; the keys are the wrapper objects that
            // InitParameters just created.
            propertyUpdateActions = new Dictionary<Parameter, Action>();

            // Each entry raises the property that holds the wrapper. Entries with extra actions
            // also raise the checkbox flags derived from that parameter's bits.
            AddPropertyUpdateAction(SpeedFfGain, () => SpeedFfGain);
            AddPropertyUpdateAction(SpeedFfFilter, () => SpeedFfFilter);
            AddPropertyUpdateAction(TorqueFfGain, () => TorqueFfGain);
            AddPropertyUpdateAction(TorqueFfFilter, () => TorqueFfFilter);
            // Both checkboxes read bits of 6-10, so a change to it notifies both of them.
            AddPropertyUpdateAction(LoadFluctuationSuppression, () => LoadFluctuationSuppression, () =>
            {
                OnPropertyChanged(() => IsEnableLoadFluctuationSuppression);
                OnPropertyChanged(() => IsAutoAdjustmentLoadFluctuationSuppression);
            });
            AddPropertyUpdateAction(LoadFluctuationGain, () => LoadFluctuationGain);
            AddPropertyUpdateAction(LoadFluctuationFilter, () => LoadFluctuationFilter);

            AddPropertyUpdateAction(LoadEstimationFilter, () => LoadEstimationFilter);  // パラメータ変更検知用
            AddPropertyUpdateAction(TorqueCompensationFrequency1, () => TorqueCompensationFrequency1);  // パラメータ変更検知用
            AddPropertyUpdateAction(TorqueCompensationFrequency2, () => TorqueCompensationFrequency2);  // パラメータ変更検知用
            AddPropertyUpdateAction(LoadEstimationCount, () => LoadEstimationCount);  // パラメータ変更検知用

            AddPropertyUpdateAction(CurrentLoopGainResponse, () => CurrentLoopGainResponse);
            AddPropertyUpdateAction(CurrentFeedForwardResponse, () => CurrentFeedForwardResponse);
            AddPropertyUpdateAction(FirstPositionLoopGain, () => FirstPositionLoopGain);
            AddPropertyUpdateAction(FirstSpeedLoopGain, () => FirstSpeedLoopGain);
            AddPropertyUpdateAction(FirstSpeedIntegralTimeConstant, () => FirstSpeedIntegralTimeConstant);
            AddPropertyUpdateAction(FirstTorqueFilter, () => FirstTorqueFilter);
            AddPropertyUpdateAction(SecondPositionLoopGain, () => SecondPositionLoopGain);
            AddPropertyUpdateAction(SecondSpeedIntegralTimeConstant, () => SecondSpeedIntegralTimeConstant);  // パラメータ変更検知用
            AddPropertyUpdateAction(SecondSpeedLoopGain, () => SecondSpeedLoopGain);
            AddPropertyUpdateAction(SecondTorqueFilter, () => SecondTorqueFilter);
            AddPropertyUpdateAction(SecondGainSetting, () => SecondGainSetting);
            AddPropertyUpdateAction(PositionControlSwitchingMode, () => PositionControlSwitchingMode);
            AddPropertyUpdateAction(PositionControlSwitchingDelayTime, () => PositionControlSwitchingDelayTime);
            AddPropertyUpdateAction(PositionControlSwitchingLevel, () => PositionControlSwitchingLevel);
            AddPropertyUpdateAction(PositionControlSwitchingHysteresis, () => PositionControlSwitchingHysteresis);
            AddPropertyUpdateAction(PositionControlSwitchingTime, () => PositionControlSwitchingTime);
            AddPropertyUpdateAction(ThirdPositionGainEnableTime, () => ThirdPositionGainEnableTime);
            AddPropertyUpdateAction(ThirdPositionGainRate, () => ThirdPositionGainRate);
            // IsEnableProcess reads bit 14 of this parameter, so it is notified along with it.
            AddPropertyUpdateAction(QuadrantProcessEnable, () => QuadrantProcessEnable, () =>
            {
                OnPropertyChanged(() => IsEnableProcess);
            });
            // IsEnableProcessHpfClear reads bit 1 of 6-97, so it is notified along with it.
            AddPropertyUpdateAction(QuadrantProcessHpfClearEnable, () => QuadrantProcessHpfClearEnable, () =>
            {
                OnPropertyChanged(() => IsEnableProcessHpfClear);
            });
            AddPropertyUpdateAction(QuadrantProcessPositiveCorrection, () => QuadrantProcessPositiveCorrection);
            AddPropertyUpdateAction(QuadrantProcessNegativeCorrection, () => QuadrantProcessNegativeCorrection);
            AddPropertyUpdateAction(QuadrantProcessDelayTime, () => QuadrantProcessDelayTime);
            AddPropertyUpdateAction(QuadrantProcessFilterL, () => QuadrantProcessFilterL);
            AddPropertyUpdateAction(QuadrantProcessFilterH, () => QuadrantProcessFilterH);
            AddPropertyUpdateAction(HybridDampingGain, () => HybridDampingGain);
            AddPropertyUpdateAction(HybridDampingFilter, () => HybridDampingFilter);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionFrequency1st, () => SpeedFluctuationSuppressionFrequency1st);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionGain1st, () => SpeedFluctuationSuppressionGain1st);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionDampingRatio1st, () => SpeedFluctuationSuppressionDampingRatio1st);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionFrequency2nd, () => SpeedFluctuationSuppressionFrequency2nd);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionGain2nd, () => SpeedFluctuationSuppressionGain2nd);
            AddPropertyUpdateAction(SpeedFluctuationSuppressionDampingRatio2nd, () => SpeedFluctuationSuppressionDampingRatio2nd);
        }

        /// <summary>
        /// パラメーター更新アクションを辞書に追加する
        /// </summary>
        private void AddPropertyUpdateAction<T>(Parameter parameter, System.Linq.Expressions.Expression<Func<T>> propertyExpression, Action additionalAction = null)
        {
            // A missing parameter gets no entry, so neither UpdateProperty nor the one-second
            // polling ever touches it.
            if (parameter == null) return;

            // The property notification comes first, then the optional extra notifications.
            Action updateAction = () =>
            {
                OnPropertyChanged(propertyExpression);
                additionalAction?.Invoke();
            };

            // Dictionary.Add throws if the same wrapper is registered twice.
            propertyUpdateActions.Add(parameter, updateAction);
        }

        /// <summary>
        /// 指定パラメーターのプロパティを更新する
        /// </summary>
        private void UpdateProperty(Parameter parameter)
        {
            if (parameter == null) return;

            // Parameters without an entry, such as those fetched with isNeedWatch false, are
            // ignored silently.
            if (propertyUpdateActions.TryGetValue(parameter, out var updateAction))
            {
                updateAction();
            }
        }

        /// <summary>
        /// すべてのプロパティを更新する
        /// </summary>
        private void UpdateAllProperty()
        {
            // Parameter properties are notified first, then the derived flags that read the amp's
            // settings.
            UpdateAllParameterProperties();
            UpdateAdditionalStateProperties();
        }

        /// <summary>
        /// 登録されているすべてのパラメーターのプロパティを更新する
        /// </summary>
        private void UpdateAllParameterProperties()
        {
            // Null before the first InitializePropertyUpdateActions, which is the case while
            // InitParameters runs during the first Shown.
            if (propertyUpdateActions == null) return;

            foreach (var kvp in propertyUpdateActions)
            {
                var param = kvp.Key;
                var action = kvp.Value;

                if (param != null)
                {
                    action();
                }
            }
        }

        /// <summary>
        /// パラメーター以外の状態プロパティを更新する
        /// </summary>
        private void UpdateAdditionalStateProperties()
        {
            // These getters read 6-32, 6-47, the RTAT mode and the control mode each time they are
            // evaluated, so raising them makes bindings redo the table lookups.
            OnPropertyChanged(() => IsEnableFeedForwardRatio);
            OnPropertyChanged(() => IsEnableLoadFluctuation);
            OnPropertyChanged(() => IsEnableTorqueCompensation);
            OnPropertyChanged(() => IsEnableGainSwitching);
            OnPropertyChanged(() => IsEnableThirdPositionGain);
            OnPropertyChanged(() => IsEnableLoadFluctuationSuppression2);
            OnPropertyChanged(() => IsEnableLoadFluctuationFilter);
            OnPropertyChanged(() => IsEnableLoadFluctuationGainFilterCount);
            OnPropertyChanged(() => IsEnableGainSwitching2);
            OnPropertyChanged(() => IsEnablePowerSupply);
            OnPropertyChanged(() => IsEnableHybrid);
            OnPropertyChanged(() => IsEnablEquadrantProcess);
            OnPropertyChanged(() => FeedforwardVisibility);
            // Evaluates over speedFluctuationParameters, which InitSpeedFluctuationParameters
            // fills.
            OnPropertyChanged(() => SpeedFluctuationSuppressionVisible);
        }
        #endregion

        #region 3.同期リード処理
        /// <summary>
        /// パラメータ読み取り(1秒ポーリング)
        /// </summary>
        private void SyncReadParamters(object sender, PollingEventArgs e)
        {
            // Does nothing until a device is selected and the dictionary exists.
            if (amp == null || propertyUpdateActions == null) { return; }
            // Only parameters registered in propertyUpdateActions are re-read. A failed read
            // leaves that value unchanged and raises no notification for it.
            foreach (var kvp in propertyUpdateActions)
            {
                var parameter = kvp.Key;
                if (parameter != null && amp.ReadParameter(parameter.Assrotment, parameter.No, out var v))
                {
                    // The read value replaces the wrapper's Value before its notification action
                    // runs, so bindings see the device value.
                    parameter.Value = v;
                    kvp.Value();
                }
            }
        }
        #endregion

        #region 速度変動抑圧機能系のヘルパーメソッド

        /// <summary>
        /// 速度変動抑圧機能に必要なすべてのパラメーターが存在するかを確認する
        /// </summary>
        /// <returns>必要なすべてのパラメーターが存在する場合はtrue、そうでない場合はfalse</returns>
        private bool HasAllSpeedFluctuationSuppressionParameters()
        {
            // All six must have been found in DisplayParameters; one null hides the section.
            return speedFluctuationParameters.All(p => p != null);
        }

        /// <summary>
        /// 速度変動抑圧機能のパラメーターがメーカー使用以外かを確認する
        /// </summary>
        /// <returns>速度変動抑圧機能のパラメーターがメーカー使用以外の場合はtrue、そうでない場合はfalse</returns>
        private bool IsSpeedFluctuationSuppressionManufacturerUse()
        {
            // True only when no parameter in the array reports CheckManufacturerUse. It runs after
            // the null check in SpeedFluctuationSuppressionVisible because && short-circuits,
            // which keeps p non-null here.
            return speedFluctuationParameters.All(p => !p.CheckManufacturerUse());
        }
        #endregion

        #region 有効性判定用ヘルパー
        private bool IsGainSwitchingModeEnabled() // ゲイン切り替え有効性で使われる
        {
            // Reads 6-32 from the setting list on every call.
            var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
            var targetValue = BitValueUtility.GetBitRangeValue(param632.Value, 9, 2);
            // Returns false only when range (2, 2) equals 1 and range (9, 2) holds 1 or 2.
            // Example: (2, 2) = 1 with (9, 2) = 2 gives false, (9, 2) = 0 or 3 gives true, and (2,
            // 2) = 0 gives true whatever (9, 2) holds.
            if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
            {
                if (targetValue == 1 || targetValue == 2) //targetValueに1，2が入ってたら false
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Wraps amp.IsA6 so it can sit in the table cells next to the other helpers; amp must be
        /// set.
        /// </summary>
        private bool IsA6Amp() // amp.IsA6で使う
        {
            return amp.IsA6;
        }


        /// <summary>
        /// Same test as IsGainSwitchingModeEnabled; the third position gain table uses it for RTAT
        /// mode 7.
        /// </summary>
        private bool IsThirdGainModeEnabled() // 第３ゲイン設定有効性で使われる
        {
            var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
            var targetValue = BitValueUtility.GetBitRangeValue(param632.Value, 9, 2);
            if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
            {
                if (targetValue == 1 || targetValue == 2) //targetValueに1，2が入ってたら false
                {
                    return false;
                }
            }
            return true;
        }

        private bool IsThirdGainModeEnabledExceptA6() // 第３ゲイン設定有効性で使われる
        {
            // On A6 amplifiers the 6-32 check is skipped and the result is always true; otherwise
            // the result matches IsThirdGainModeEnabled.
            if (!amp.IsA6)
            {
                var param632 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 32).FirstOrDefault();
                var targetValue = BitValueUtility.GetBitRangeValue(param632.Value, 9, 2);
                if (BitValueUtility.GetBitRangeValue(param632.Value, 2, 2) == 1)
                {
                    if (targetValue == 1 || targetValue == 2) //targetValueに1，2が入ってたら false
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        #endregion
    }
}
