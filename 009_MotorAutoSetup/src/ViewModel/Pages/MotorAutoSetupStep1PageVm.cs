/*
 * Backs the first page of the motor auto-setup wizard, where motor type, current, feedback scale
 * and magnetic pole settings are entered for the servo amplifier held by the MotorAutoSetupManager
 * singleton. The constructor fetches each parameter object from the amplifier, subscribes to value
 * changes on Pr9.00, Pr9.06, Pr9.07 and Pr9.01, and raises change notifications so the view binds
 * to the new objects. Those handlers only re-raise notifications; every dependent property
 * recomputes its text or flag from the amplifier or the manager when the view reads it. The wizard
 * calls Shown each time the page appears, which re-derives the magnetic pole input mode from the
 * stored Pr9.02 and Pr9.30 values. The support-input check is the one getter with a side effect:
 * when its result is in range it writes the computed Pr9.30 value back to the amplifier.
 */
using System;
using System.Linq.Expressions;
using System.Windows;
using SolveRex;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;

namespace MotorAutoSetup.ViewModel.Pages
{
    public class MotorAutoSetupStep1PageVm : MotorAutoSetupStepPageBase
    {
        #region Fields

        /// <summary>
        /// Taken once from the manager in the constructor; every amplifier-backed getter reads
        /// through this reference, so the page keeps working on the same amplifier object for its
        /// whole lifetime.
        /// </summary>
        private ServoAmp amp;
        /// <summary>
        /// Both selection fields start at their zero values, MagneticPolePitch and Direct, until
        /// Shown or the view sets them.
        /// </summary>
        private MagneticPoleType selectMagneticPole;
        private PulseInputType selectPulseInput;

        #endregion

        #region Properties

        /// <summary>
        /// Fixed and star sizes for the view's grid columns: 8 and 50 pixels at the edges, with the
        /// label and control columns sharing the remaining width in a 2:3 ratio.
        /// </summary>
        public GridLength GridPrevMargin { get; } = new GridLength(8);
        public GridLength GridLabelMargin { get; } = new GridLength(2, GridUnitType.Star);
        public GridLength GridControlMargin { get; } = new GridLength(3, GridUnitType.Star);
        public GridLength GridAfterMargin { get; } = new GridLength(50);

        public MotorAutoSetupStep1PageVm()
        {
            amp = MotorAutoSetupManager.Instance.ServoAmp;

            // Each call takes a group and an index, which the property comments below list in the
            // PrN.MM form, for example group 9, index 0 for Pr9.00.
            MotorTypeParametersConfig = amp.Parameters.GetParameter(9, 0);
            NumberOfPolePairsPerRotationParamConfig = amp.Parameters.GetParameter(9, 3);
            MovableSectionOrMotorInertiaParamConfig = amp.Parameters.GetParameter(9, 4);
            RatedMotorThrustOrTorqueParamConfig = amp.Parameters.GetParameter(9, 5);
            RatedMotorEffectiveCurrentParamConfig = amp.Parameters.GetParameter(9, 6);
            MaximumInstantaneousMotorCurrentParamConfig = amp.Parameters.GetParameter(9, 7);
            CarrierFrequencySelectionParamConfig = amp.Parameters.GetParameter(9, 11);
            FeedbackScaleResolutionOrPulsesParamConfig = amp.Parameters.GetParameter(9, 1);
            FeedbackScaleSelectionParamConfig = amp.Parameters.GetParameter(3, 23);
            MagneticPolePitchParamConfig = amp.Parameters.GetParameter(9, 2);
            NumberOfPulsesPerMagneticPoleParamConfig = amp.Parameters.GetParameter(9, 30);
            FirstThrustLimitParamConfig = amp.Parameters.GetParameter(0, 13);
            OverSpeedLevelSetupParamConfig = amp.Parameters.GetParameter(9, 10);
            MagneticPolesDetectionMethodSelectionParamConfig = amp.Parameters.GetParameter(9, 20);
            SecondOverSpeedLevelSetupParamConfig = amp.Parameters.GetParameter(6, 15);
            // Reads the manager value and writes it straight back through the setter, which keeps
            // the stored value but raises the pitch and support-check notifications; at this point
            // the pole mode is still MagneticPolePitch, so the check returns false without writing
            // anything.
            SupportInputMagneticPolePitch = MotorAutoSetupManager.Instance.SupportInputMagneticPolePitch;

            // Pr9.00=モータ形式選択変更アクションのハンドラを再登録する
            MotorTypeParametersConfig.ParameterValueChangeEventHandler -= UpdatedMotorTypeParametersConfig_Pr9_00;
            // Removing before adding keeps this instance's handler from being attached twice to
            // the same parameter object.
            MotorTypeParametersConfig.ParameterValueChangeEventHandler += UpdatedMotorTypeParametersConfig_Pr9_00;

            // PR9.06=定格モータ有効電流のハンドラを再登録する
            RatedMotorEffectiveCurrentParamConfig.ParameterValueChangeEventHandler -= UpdatedMotorTypeParametersConfig_Pr9_06_07;
            RatedMotorEffectiveCurrentParamConfig.ParameterValueChangeEventHandler += UpdatedMotorTypeParametersConfig_Pr9_06_07;
            // PR9.07=最大瞬時モータ有効電流のハンドラを再登録する
            MaximumInstantaneousMotorCurrentParamConfig.ParameterValueChangeEventHandler -= UpdatedMotorTypeParametersConfig_Pr9_06_07;
            MaximumInstantaneousMotorCurrentParamConfig.ParameterValueChangeEventHandler += UpdatedMotorTypeParametersConfig_Pr9_06_07;

            // A Pr9.01 change feeds the support-input pulse calculation, so it re-triggers the
            // over-range check.
            FeedbackScaleResolutionOrPulsesParamConfig.ParameterValueChangeEventHandler -= UpdateSupportInputPulsePerMagneticPole;
            FeedbackScaleResolutionOrPulsesParamConfig.ParameterValueChangeEventHandler += UpdateSupportInputPulsePerMagneticPole;

            // Raised after all assignments because the auto-properties themselves do not notify.
            OnPropertyChanged(() => MotorTypeParametersConfig);
            OnPropertyChanged(() => NumberOfPolePairsPerRotationParamConfig);
            OnPropertyChanged(() => MovableSectionOrMotorInertiaParamConfig);
            OnPropertyChanged(() => RatedMotorThrustOrTorqueParamConfig);
            OnPropertyChanged(() => RatedMotorEffectiveCurrentParamConfig);
            OnPropertyChanged(() => MaximumInstantaneousMotorCurrentParamConfig);
            OnPropertyChanged(() => CarrierFrequencySelectionParamConfig);
            OnPropertyChanged(() => FeedbackScaleResolutionOrPulsesParamConfig);
            OnPropertyChanged(() => FeedbackScaleSelectionParamConfig);
            OnPropertyChanged(() => MagneticPolePitchParamConfig);
            OnPropertyChanged(() => NumberOfPulsesPerMagneticPoleParamConfig);
            OnPropertyChanged(() => FirstThrustLimitParamConfig);
            OnPropertyChanged(() => OverSpeedLevelSetupParamConfig);
            OnPropertyChanged(() => MagneticPolesDetectionMethodSelectionParamConfig);
            OnPropertyChanged(() => SecondOverSpeedLevelSetupParamConfig);
            OnPropertyChanged(() => SupportInputMagneticPolePitch);
        }

        /// <summary>
        /// Chooses whether the pole is entered as a pitch (Pr9.02) or as pulses per pole (Pr9.30).
        /// </summary>
        public enum MagneticPoleType : byte
        {
            MagneticPolePitch = 0,
            PulsePerMagneticPole = 1,
        }
        /// <summary>
        /// Chooses whether the pulse count is typed in directly or computed through the support
        /// input.
        /// </summary>
        public enum PulseInputType : byte
        {
            Direct = 0,
            Support = 1
        }

        public ParametersConfig MotorTypeParametersConfig { get; set; }

        /// <summary>
        /// Read live from the amplifier with no stored copy; the Pr9.00 handler raises its
        /// notification so the view re-reads it.
        /// </summary>
        public bool MotorTypeSelected
        {
            get { return amp.MotorTypeSelected; }
        }

        public bool MotorTypeVCM
        {
            get { return amp.MotorTypeVCM; }
        }

        public ParametersConfig NumberOfPolePairsPerRotationParamConfig { get; set; }

        public ParametersConfig MovableSectionOrMotorInertiaParamConfig { get; set; }

        //------Pr9.05 定格推力・トルク------
        public ParametersConfig RatedMotorThrustOrTorqueParamConfig { get; set; }

        //------Pr9.06 定格モータ有効電流------
        public ParametersConfig RatedMotorEffectiveCurrentParamConfig { get; set; }

        //------Pr9.07 最大瞬時モータ有効電流------
        public ParametersConfig MaximumInstantaneousMotorCurrentParamConfig { get; set; }

        //------Pr9.11 キャリア周波数変更------
        public ParametersConfig CarrierFrequencySelectionParamConfig { get; set; }

        //------Pr9.20 磁極検出方法設定------
        public ParametersConfig MagneticPolesDetectionMethodSelectionParamConfig { get; set; }

        //------Pr9.01 フィードバックスケール分解能------
        public ParametersConfig FeedbackScaleResolutionOrPulsesParamConfig { get; set; }

        //------Pr03_23 フィードバックスケール位相Ｚ信号レベル選択------
        public ParametersConfig FeedbackScaleSelectionParamConfig { get; set; }

        //------Pr9.02 磁極ピッチ------
        public ParametersConfig MagneticPolePitchParamConfig { get; set; }

        //------Pr9.30 磁極検出信号1相あたりのパルス数------
        public ParametersConfig NumberOfPulsesPerMagneticPoleParamConfig { get; set; }

        //------Pr0.13・Pr9.10------
        public ParametersConfig FirstThrustLimitParamConfig { get; set; }
        public ParametersConfig OverSpeedLevelSetupParamConfig { get; set; }

        //------Pr6.15------
        public ParametersConfig SecondOverSpeedLevelSetupParamConfig { get; set; }

        /// <summary>
        /// サポート入力、磁極ピッチ [0.1um]
        /// </summary>
        public long SupportInputMagneticPolePitch
        {
            get { return MotorAutoSetupManager.Instance.SupportInputMagneticPolePitch; }
            set
            {
                // Stored on the manager rather than on this page, then the over-range flag is
                // re-notified so its getter runs again with the new pitch.
                MotorAutoSetupManager.Instance.SupportInputMagneticPolePitch = value;
                OnPropertyChanged(() => SupportInputMagneticPolePitch);
                OnPropertyChanged(() => IsOverSupportInputPulsePerMagneticPole);
            }
        }

        /// <summary>
        /// サポート入力、磁極ピッチの最大値
        /// </summary>
        public long SupportInputMagneticPolePitchMaxValue
        {
            get { return MotorAutoSetupManager.Instance.CalcSupportInputMagneticPolePitchMaxValue(); }
        }

        /// <summary>
        /// [判定値]サポート入力、磁極検出信号1相あたりのパルス数, [オーバー=True]
        /// </summary>
        public bool IsOverSupportInputPulsePerMagneticPole
        {
            get
            {
                // The calculation runs only when pulses per pole are entered through the support
                // input; every other combination reports false and writes nothing.
                if (SelectMagneticPole == MagneticPoleType.PulsePerMagneticPole &&
                    SelectPulseInput == PulseInputType.Support)
                {
                    long calc9_30 = MotorAutoSetupManager.Instance.CalcSupportInputPulsePerMagneticPole();
                    // 適正値より大きい値が返ってきたか計算で求める。
                    if (MotorAutoSetupManager.Instance.IsOverSupportInputPulsePerMagneticPole(calc9_30)) { return true; }

                    // 適正値以下の場合、DisplayValueをセットしなければい励磁位置検出ができないので、
                    amp.Parameters.SetDisplayValue(9, 30, calc9_30);
                    return false;
                }
                return false;
            }
        }

        /// <summary>
        /// 磁極検出方法
        /// </summary>
        public MagneticPoleType SelectMagneticPole
        {
            get { return selectMagneticPole; }
            set
            {
                selectMagneticPole = value;
                OnPropertyChanged(() => SelectMagneticPole);
                OnPropertyChanged(() => IsOverSupportInputPulsePerMagneticPole);
            }
        }

        /// <summary>
        /// サポート入力、磁極検出信号1相あたりのパルス数
        /// </summary>
        public PulseInputType SelectPulseInput
        {
            get { return selectPulseInput; }
            set
            {
                selectPulseInput = value;
                OnPropertyChanged(() => SelectPulseInput);
                OnPropertyChanged(() => IsOverSupportInputPulsePerMagneticPole);
            }
        }

        //------Pr9.02状態遷移図用------
        public string ThrustLimitExplanation
        {
            get
            {
                // A zero in either current field gives the error wording, which carries only the
                // thrust or torque word; otherwise the explanation also shows the amplifier's
                // computed limit.
                if (RatedMotorEffectiveCurrentParamConfig.DisplayValue == 0 || MaximumInstantaneousMotorCurrentParamConfig.DisplayValue == 0)
                {
                    return String.Format(Resources.MsgLimitError, ChangeTorqueLimit);
                }
                return String.Format(Resources.MsgLimitExplanation, ChangeTorqueLimit, amp.ThrustLimit);
            }
        }

        public string ThrustLimitCalculation
        {
            // Only text for the view. When the Pr9.00 display value is 3, Pr9.07 is divided by
            // Pr9.06 directly; otherwise it is also divided by √2 first. With Pr9.07 = 3 and
            // Pr9.06 = 1 the formulas give 300 % and about 212 %.
            get { return MotorTypeParametersConfig.DisplayValue == 3 ? "(([Pr9.07] / [Pr9.06]) * 100 %)" : "(([Pr9.07] / 2 ^ (1/2) / [Pr9.06]) * 100 %)"; }
        }

        //------下部メッセージ表示用------
        public string IsOverThrustLimit_Error
        {
            get { return String.Format(Resources.MsgIsOverThrustLimit, ChangeTorqueLimit); }
        }

        public bool IsOverThrustLimit
        {
            get { return (amp.IsOverThrustLimit); }
        }

        /// <summary>
        /// パルス入力数の説明文
        /// </summary>
        public string NumberOfPulsesPerMagneticPoleFormula
        {
            // Builds the formula text around the current label of the Pr9.01 parameter.
            get { return string.Format(Resources.MsgCalcPr9_30, FeedbackScaleResolutionOrPulsesParamConfig.Label); }
        }

        /// <summary>
        /// 10進数入力欄の活性プロフィール表示。Pr10=を10進数で入力する注意メッセージ表示
        /// </summary>
        public bool IsDecimalVisible { get { return MotorAutoSetupManager.Instance.IsDecimalVisible; } }

        /// <summary>
        /// 10進数入力欄のチェックON/OFF。inc単位での位置範囲を表示するかを切り替え
        /// </summary>
        public bool IsDecimalCheck
        {
            get { return MotorAutoSetupManager.Instance.IsDecimal; }
            set
            {
                MotorAutoSetupManager.Instance.IsDecimal = value;
                OnPropertyChanged(() => IsDecimalCheck);
            }
        }

        /// <summary>
        /// モータ形式選択
        /// </summary>
        private string ChangeTorqueLimit
        {
            // Uses NumericValue, not DisplayValue. A value of 2 picks the torque wording and any
            // other value picks the thrust wording, which then fills the limit messages above.
            get { return MotorTypeParametersConfig.NumericValue == 2 ? Resources.MsgTorqueLimit : Resources.MsgThrustLimit; }
        }

        /// <summary>
        /// モータ形式選択変更アクション
        /// </summary>
        public int MotorTypeParametersSelectIndex
        {
            get { return MotorTypeParametersConfig.SelectedIndex; }
            set
            {
                // Setting the same index again does nothing, so no dialog appears and the
                // parameters are not reset.
                if (MotorTypeParametersConfig.SelectedIndex != value)
                {
                    // Any answer other than Yes leaves the selection unchanged; raising the
                    // notification makes the bound control read the old index back and drop the
                    // user's choice.
                    if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.OKCancel, Resources.MsgCheckInitOperationSetting, Application.Current.MainWindow) != MessageBoxResult.Yes)
                    {
                        OnPropertyChanged(() => MotorTypeParametersSelectIndex);
                        return;
                    }
                    // Pr9パラメータを初期化
                    amp.InitLinearAutoSetupParameter();
                    MotorTypeParametersConfig.SelectedIndex = value;
                    OnPropertyChanged(() => MotorTypeParametersConfig);
                }
            }
        }
        #endregion

        #region Methods

        /// <summary>
        /// Runs on every display of the page, so the pole mode follows the parameters as they are
        /// now, not the user's last choice.
        /// </summary>
        public override void Shown()
        {
            InitSelectMagneticPole();
            OnPropertyChanged(() => IsDecimalVisible);
        }

        private void InitSelectMagneticPole()
        {
            var pr9_02 = MagneticPolePitchParamConfig;
            var pr9_30 = NumberOfPulsesPerMagneticPoleParamConfig;

            // The pulse mode is chosen only when the pitch is zero and a pulse count exists. For
            // example, Pr9.02 = 0 and Pr9.30 = 500 gives PulsePerMagneticPole, while both zero or
            // both non-zero gives MagneticPolePitch.
            if (pr9_02.DisplayValue == 0 && pr9_30.DisplayValue != 0)
            {
                SelectMagneticPole = MagneticPoleType.PulsePerMagneticPole;
            }
            else
            {
                SelectMagneticPole = MagneticPoleType.MagneticPolePitch;
            }
        }

        /// <summary>
        /// Pr9.00設定値変更でPr9.02 状態遷移図などの再描画
        /// </summary>
        /// <param name="param"></param>
        private void UpdatedMotorTypeParametersConfig_Pr9_00(ParametersConfig param)
        {
            // The parameter argument is not used; a motor type change affects the limit wording,
            // the type flags, the selected index and the formula, so all of them are re-notified.
            OnPropertyChanged(() => ThrustLimitExplanation);
            OnPropertyChanged(() => IsOverThrustLimit_Error);
            OnPropertyChanged(() => MotorTypeSelected);
            OnPropertyChanged(() => MotorTypeVCM);
            OnPropertyChanged(() => MotorTypeParametersSelectIndex);
            OnPropertyChanged(() => ThrustLimitCalculation);
        }

        /// <summary>
        /// Pr9.06もしくはPr9.07設定値変更でPr9.02 状態遷移図などの再描画
        /// </summary>
        /// <param name="param"></param>
        private void UpdatedMotorTypeParametersConfig_Pr9_06_07(ParametersConfig param)
        {
            // Either current change alters the thrust limit ratio, so the explanation and the
            // over-limit flag are refreshed.
            OnPropertyChanged(() => ThrustLimitExplanation);
            OnPropertyChanged(() => IsOverThrustLimit);
        }

        /// <summary>
        /// Pr9.01の設定値変更で IsOverSupportInputPulsePerMagneticPoleを再描画
        /// </summary>
        /// <param name="param"></param>
        private void UpdateSupportInputPulsePerMagneticPole(ParametersConfig param)
        {
            // Re-notifying makes the view run the getter again, which may also write Pr9.30 as
            // described above.
            OnPropertyChanged(() => IsOverSupportInputPulsePerMagneticPole);
        }

        #endregion
    }
}
