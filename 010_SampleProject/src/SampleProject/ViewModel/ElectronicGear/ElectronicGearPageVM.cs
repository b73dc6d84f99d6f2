/*
 * Page view model for electronic gear settings. Shown takes the selected device from the manager,
 * fetches its gear-related parameters keyed by RelatedParameterType, and subscribes to their value
 * changes. It then dispatches on the setting type: B, or N and S sharing one path. The dispatch
 * sets the mode flags and fills index-aligned lists of gear ratios and error messages. Each later
 * parameter change reruns only the type's ratio update and raises all property changes. Closing
 * unsubscribes. Shown must run first, because TargetAmp stays null until it is assigned there.
 */
using System.Collections.Generic;
using System.Linq;
using SampleProject.Model.Device;
using SampleProject.Model.ElectronicGear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.SettingCommon;

namespace SampleProject.ViewModel.ElectronicGear
{
    /// <summary>
    /// 電子ギア設定画面のVM
    /// </summary>
    public class ElectronicGearPageVm : PageVmBase, ISettingPage
    {
        #region コンストラクタ

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public ElectronicGearPageVm()
        {
            _ = this.UpdatePageDataContextChangedHandler;
        }

        #endregion

        #region プロパティ

        /// <summary>
        /// 電子ギア設定に関わるパラメータ
        /// </summary>
        public Dictionary<RelatedParameterType, Parameter> Parameters { get; set; } = new Dictionary<RelatedParameterType, Parameter>();

        /// <summary>
        /// 歯車比計算結果文字列 B-Type用
        /// </summary>
        public List<string> ErrorStrToBtype { get; set; } = new List<string> { string.Empty, string.Empty };

        /// <summary>
        /// 歯車比計算結果値 B-Type用
        /// </summary>
        public List<double> ResultValuesToBtype { get; set; } = new List<double> { 1.0, 1.0 };

        /// <summary>
        /// 歯車比計算結果文字列 N-Type用
        /// </summary>
        public List<string> ErrorStrToNtype { get; set; } = new List<string> { string.Empty, string.Empty, string.Empty, string.Empty, string.Empty };

        /// <summary>
        /// 歯車比計算結果値 N-Type用
        /// </summary>
        public List<double> ResultValuesToNtype { get; set; } = new List<double> { 1.0, 1.0, 1.0, 1.0, 1.0 };

        #endregion

        #region IPageVM実装

        /// <summary>
        /// 検索可能か
        /// </summary>
        public bool IsEnableSearch => false;

        /// <summary>
        /// 検索ワード
        /// </summary>
        public string SearchWord { get; set; }

        /// <summary>
        /// 現在のパラメータ表示が16進入力モードか
        /// </summary>
        public bool IsHexInputMode { get; set; }

        #endregion

        #region ISettingPage実装

        public event System.EventHandler UpdatePageDataContextChangedHandler;

        /// <summary>
        /// Null until Shown assigns it, so IsLinearAmp and the mode setters need Shown to have run.
        /// </summary>
        public ServoAmp TargetAmp { get; private set; }

        /// <summary>
        /// Recomputed from TargetAmp by the factory on every read, and not cached.
        /// </summary>
        public ElectronicGearSettingType SettingType => ElectronicGearSettingFactory.GetType(TargetAmp);

        #region プロパティ

        /// <summary>
        /// リニアアンプか
        /// </summary>
        public bool IsLinearAmp => TargetAmp.IsLinearMotor;

        /// <summary>
        /// パルス設定か(B-Type)
        /// </summary>
        private bool isSettingPluse;
        /// <summary>
        /// Setting this to true forces the four revolution parameters to 1. Setting it to false
        /// leaves the values alone. All four keys must be in Parameters, or the indexer throws
        /// KeyNotFoundException.
        /// </summary>
        public bool IsSettingPluse
        {
            get => isSettingPluse;
            set
            {
                this.isSettingPluse = value;
                if (this.isSettingPluse)
                {
                    Parameters[RelatedParameterType.MotorRevolutions].Value = 1;
                    Parameters[RelatedParameterType.MotorShaftRevolutions].Value = 1;
                    Parameters[RelatedParameterType.DrivingShaftRevolutions].Value = 1;
                    Parameters[RelatedParameterType.FeedDrivingShaftRevolutions].Value = 1;
                }
                RaiseAllPropertyChanged();
            }
        }

        /// <summary>
        /// 分子と分母の値に基づいて計算か(B-Type)
        /// </summary>
        private bool isNumDen;
        /// <summary>
        /// Setting this to true sets MotorRevolutions and FeedDrivingShaftRevolutions to 1 and
        /// copies EncoderIncrements into Feed. For example, EncoderIncrements 10000 gives Feed
        /// 10000.
        /// </summary>
        public bool IsNumDen
        {
            get => isNumDen;
            set
            {
                this.isNumDen = value;
                if (this.isNumDen)
                {
                    Parameters[RelatedParameterType.MotorRevolutions].Value = 1;
                    Parameters[RelatedParameterType.FeedDrivingShaftRevolutions].Value = 1;
                    long encoderIncrements = Parameters[RelatedParameterType.EncoderIncrements].Value;
                    Parameters[RelatedParameterType.Feed].Value = encoderIncrements;
                }
                RaiseAllPropertyChanged();
            }
        }

        /// <summary>
        /// 計算値が1:1でない時に表示するチェックボックスの状態(N-Type)
        /// </summary>
        private bool isNotFullClose = true;
        /// <summary>
        /// Turning this on keeps a nonzero PulseParRev, or fills in a zero one from the amp's
        /// encoder increments. Turning it off writes 0. The parameter is written and Parameters is
        /// notified before the flag itself changes.
        /// </summary>
        public bool IsNotFullClose
        {
            get => isNotFullClose;
            set
            {
                // ONにするとき、値が未入力なら値を入れる、OKならそのまま
                long target;
                if (value == true)
                {
                    // For example, PulseParRev 2500 stays 2500, while 0 is replaced by
                    // GetEncoderIncrements. That call reads the first child's SettingParameters,
                    // not the DisplayParameters that Parameters was built from.
                    if (Parameters[RelatedParameterType.PulseParRev].Value == 0)
                    {
                        // パルス数を取得する
                        target = TargetAmp.ElectronicGearSetting
                            .GetEncoderIncrements(TargetAmp.Childs[0].SettingParameters);
                    }
                    else
                    {
                        target = Parameters[RelatedParameterType.PulseParRev].Value;
                    }
                }
                else
                {
                    // Writing 0 makes the isPppr check in ShowValuesToNtype come out false the
                    // next time the page is shown.
                    target = 0;
                }
                Parameters[RelatedParameterType.PulseParRev].Value = target;

                this.OnPropertyChanged(() => Parameters);

                isNotFullClose = value;
                this.OnPropertyChanged(() => IsNotFullClose);
            }
        }

        #endregion

        #region パブリックメソッド

        public override void Shown()
        {
            // Set first, so the early return for an unknown type still reports OK.
            this.ShownResult = ShownResult.OK;

            // This is the first selected edit device, or null if none is selected.
            TargetAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(amp => amp.IsSelected);

            // Empties the old dictionary instance before the reference is replaced, so anything
            // still bound to the old instance sees no entries.
            this.Parameters.Clear();
            Parameters = TargetAmp.ElectronicGearSetting.GetRelatedParameters(TargetAmp.Childs[0].DisplayParameters);
            // Null entries are skipped. Removing before adding keeps a single subscription when
            // Shown runs again on the same Parameter objects.
            foreach (var param in Parameters.Values.Where(p => p != null))
            {
                param.ParameterValueChangeEventHandler -= this.ParameterValueChanged;
                param.ParameterValueChangeEventHandler += this.ParameterValueChanged;
            }

            // S-type shares the N-type display path.
            Dictionary<ElectronicGearSettingType, System.Action>
                action = new Dictionary<ElectronicGearSettingType, System.Action>
                {
                    { ElectronicGearSettingType.B, ShowValuesToBtype },
                    { ElectronicGearSettingType.N, ShowValuesToNtype },
                    { ElectronicGearSettingType.S, ShowValuesToNtype }
                };

            // For an unknown type, a log entry is written and the method returns before
            // RaiseAllPropertyChanged, so the view gets no notification.
            if (!action.TryGetValue(SettingType, out System.Action displayValuesAction))
            {
                P7Log.Print(P7LogTypes.Exception, $"Unknown Type:{this.SettingType}", 1);
                return;
            }

            displayValuesAction.Invoke();

            this.RaiseAllPropertyChanged();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Null entries are skipped, matching the subscription loop in Shown.
            foreach (var param in Parameters.Values)
            {
                if (param != null)
                {
                    param.ParameterValueChangeEventHandler -= this.ParameterValueChanged;
                }
            }

            return base.Closing(closeReason);
        }

        /// <summary>
        /// No validation is done here; the setting is always reported as acceptable.
        /// </summary>
        public bool CheckSetting()
        {
            return true;
        }

        /// <summary>
        /// This method and UpdateSearchWord have empty bodies; IsEnableSearch is false for this
        /// page.
        /// </summary>
        public void ContentRendered()
        {
            ;
        }

        public void UpdateSearchWord(string searchWord)
        {
            ;
        }

        #endregion

        #region プライベート関数

        /// <summary>
        /// パラメータの値が変化したときに呼ばれるイベント
        /// </summary>
        /// <param name="param">変化したパラメータ</param>
        private void ParameterValueChanged(SampleProject.Model.ParameterSettings.Parameter param)
        {
            // The changed parameter itself is not used. Every change recomputes all results for
            // the current type but never touches the mode flags.
            Dictionary<ElectronicGearSettingType, System.Action>
               action = new Dictionary<ElectronicGearSettingType, System.Action>
               {
                    { ElectronicGearSettingType.B, UpdateValuesToBtype },
                    { ElectronicGearSettingType.N, UpdateValuesToNtype },
                    { ElectronicGearSettingType.S, UpdateValuesToNtype }
               };

            if (!action.TryGetValue(this.SettingType, out System.Action f))
            {
                P7Log.Print(P7LogTypes.Exception, $"Unknown Type:{this.SettingType}", 1);
                return;
            }

            f.Invoke();

            this.RaiseAllPropertyChanged();
        }

        /// <summary>
        /// 各パラメータ値の表示を更新(B-Type用)
        /// </summary>
        private void ShowValuesToBtype()
        {
            // Pulse mode needs ControlMode other than 6, a non-linear amp, and both shaft
            // revolution counts equal to 1. For example, DrivingShaftRevolutions 3 selects
            // numerator/denominator mode instead.
            bool isLinearControlMode = Parameters[RelatedParameterType.ControlMode].Value == 6;
            bool isMotorShaftRevolutionsOne = Parameters[RelatedParameterType.MotorShaftRevolutions].Value == 1;
            bool isDrivingShaftRevolutionsOne = Parameters[RelatedParameterType.DrivingShaftRevolutions].Value == 1;

            // NOTE IsSettingPluseはIsNumDenと排他な関係にある
            // モータ軸回転数とフィードバック軸回転数が1ならパルス設定、それ以外なら分子分母計算する
            IsSettingPluse = !isLinearControlMode && !IsLinearAmp && isMotorShaftRevolutionsOne && isDrivingShaftRevolutionsOne;
            // Set after IsSettingPluse so that exactly one flag is true. When it becomes true, its
            // setter overwrites Feed and two revolution values just because the page was shown.
            IsNumDen = !IsSettingPluse;

            UpdateValuesToBtype();
        }

        /// <summary>
        /// 各パラメータ値の表示を更新(N-Type用)
        /// </summary>
        private void ShowValuesToNtype()
        {
            // For example, a linear amp with PulseParRev 5000 gives IsNotFullClose false, and that
            // setter then writes 0 to PulseParRev.
            bool isLinearControlMode = Parameters[RelatedParameterType.ControlMode].Value == 6;
            bool isPppr = Parameters[RelatedParameterType.PulseParRev].Value != 0;
            IsNotFullClose = !isLinearControlMode && !IsLinearAmp && isPppr;

            UpdateValuesToNtype();
        }

        /// <summary>
        /// バリデーションし、計算値などを更新(B-Type用)
        /// </summary>
        private void UpdateValuesToBtype()
        {
            // Ratios are computed from the first child's DisplayParameters. Each error message is
            // built from the unrounded ratio in the same slot.
            List<Parameter> paramList = TargetAmp.Childs[0].DisplayParameters;
            ResultValuesToBtype[0] = TargetAmp.ElectronicGearSetting.GetGearRatio(paramList, 0, true);
            ErrorStrToBtype[0] = TargetAmp.ElectronicGearSetting.GetErrorMessage(paramList, ResultValuesToBtype[0]);

            ResultValuesToBtype[1] = TargetAmp.ElectronicGearSetting.GetGearRatio(paramList, 0, true);
            ErrorStrToBtype[1] = TargetAmp.ElectronicGearSetting.GetErrorMessage(paramList, ResultValuesToBtype[1]);

            // Rounds to three decimals with midpoint away from zero, so 2.0625 becomes 2.063.
            // ToList creates a new list that replaces the property's instance.
            ResultValuesToBtype = ResultValuesToBtype.Select(x => System.Math.Round(x, 3, System.MidpointRounding.AwayFromZero)).ToList();
        }

        /// <summary>
        /// バリデーションし、計算値などを更新(N-Type用)
        /// </summary>
        private void UpdateValuesToNtype()
        {
            List<Parameter> paramList = TargetAmp.Childs[0].DisplayParameters;
            IElectronicGearSetting setting = TargetAmp.ElectronicGearSetting;
            for (int i = 0; i < ResultValuesToNtype.Count; i++)
            {
                // Maps i = 0,1,2,3,4 to index 0,0,1,2,3, so the first two entries share index 0.
                // The last argument is false here, while the B-type path passes true.
                int index = i < 1 ? 0 : i - 1;
                ResultValuesToNtype[i] = setting.GetGearRatio(paramList, index, false);
                ErrorStrToNtype[i] = TargetAmp.ElectronicGearSetting.GetErrorMessage(paramList, ResultValuesToNtype[i]);
            }
            // Same three-decimal rounding as the B-type path. The messages were already built from
            // the unrounded values.
            ResultValuesToNtype = ResultValuesToNtype.Select(x => System.Math.Round(x, 3, System.MidpointRounding.AwayFromZero)).ToList();
        }

        #endregion

        #endregion
    }
}
