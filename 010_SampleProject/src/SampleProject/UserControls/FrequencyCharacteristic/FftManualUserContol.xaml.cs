/*
 * A WPF user control for FFT manual-mode settings that shows or hides its fields and sets their
 * captions, units and allowed ranges from the chosen mode and signals. Its selection handlers form
 * a chain: a manual-mode change narrows the view model's test-signal list, a test-signal change
 * sets up the amplitude and offset fields and narrows the input signals, and an input-signal
 * change narrows the output signals. Each narrowing step reads FftLimitData and the DataContext
 * view model, and it is skipped when the force-extend setting is on or either of them is missing.
 * After each narrowing the earlier selection is kept if it is still in the list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

using SolveRex.CustomControls;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.FrequencyCharacteristic;

namespace SampleProject.UserControls.FrequencyCharacteristic
{
    /// <summary>
    /// FftManualUserContol.xaml の相互作用ロジック
    /// </summary>
    public partial class FftManualUserContol : UserControl
    {
        #region Define Ddependency Properties

        /// <summary>
        /// FFT応答測定のマニュアルモードで入力可能な機能制限データ(DependencyProperty)
        /// </summary>
        public static readonly DependencyProperty FftLimitDataProperty =
        DependencyProperty.Register(nameof(FftLimitData), typeof(FftMeasureManualModeLimit), typeof(FftManualUserContol),
            new FrameworkPropertyMetadata(null));

        /// <summary>
        /// FFT応答測定のマニュアルモードで入力可能な機能制限データ
        /// </summary>
        public FftMeasureManualModeLimit FftLimitData
        {
            // The value lives in the dependency property store, so a binding can supply it. It is
            // registered with a null default, which is why every method that reads it checks for
            // null first.
            get => (FftMeasureManualModeLimit)GetValue(FftLimitDataProperty);
            set => SetValue(FftLimitDataProperty, value);
        }

        #endregion
        #region Define fields

        /// <summary>
        /// The number passed to the resource format template picks the signal 1 or signal 2
        /// caption. The unit fields below are appended to these captions whenever the selected test
        /// signal changes.
        /// </summary>
        private string inputSignal1AmplitudeText = string.Format(SampleProject.Properties.Resources.InputSignalAmplitude, 1);
        private string inputSignal2AmplitudeText = string.Format(SampleProject.Properties.Resources.InputSignalAmplitude, 2);
        private string inputSignal1OffsetText = string.Format(SampleProject.Properties.Resources.InputSignalOffset, 1);
        private string inputSignal2OffsetText = string.Format(SampleProject.Properties.Resources.InputSignalOffset, 2);
        /// <summary>
        /// The unit text is built once, when the control is created, from the pressure-command unit
        /// resource wrapped in brackets.
        /// </summary>
        private string analogUnit = "[" + SampleProject.Properties.Resources.PressureCommandUnit + "]";
        private string speedUnit = "[rpm]";
        private string torqueUnit = "[%]";

        #endregion
        #region Constructor

        /// <summary>
        /// インスタンスを初期化する。
        /// </summary>
        public FftManualUserContol()
        {
            // This must run first because it creates the named elements that every handler below
            // reads and writes.
            InitializeComponent();
            // 画面のデフォルトを決める。
            SelectTestSignals_SelectionChanged(null, null);

        }

        #endregion
        #region Invoke FftMeasureManualModeLimit (Use Dependency Property)

        /// <summary>
        /// By load time the FftLimitData binding may have a value, so the first layout waits until
        /// now rather than being done in the constructor.
        /// </summary>
        private void FftManualUserContol_Loaded(object sender, RoutedEventArgs e)
        {
            // 初回の画面描画
            InitControlVisibility();
        }

        private void ManualModeComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The list is narrowed before the visibility is updated because the visibility depends
            // on how many test signals are left after narrowing.
            LimitTestSignal();
            UpdateTestSignalVisibility();
        }

        private void TestSignals_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The handler only acts when a combo box raised the event.
            if (sender is not ComboBox)
            {
                return;
            }
            // Signモードの可視性を更新
            UpdateSignModeVisibility();
        }

        /// <summary>
        /// This shows the frequency rows only when the selected value equals the multi-sign
        /// resource string. Because the comparison uses the current text resource, the selected
        /// value must be that same string for the rows to appear. A missing combo box or an empty
        /// selection leaves the layout unchanged.
        /// </summary>
        private void UpdateSignModeVisibility()
        {
            // nullチェック
            if (TestSignals == null)
            {
                return;
            }

            object? selectedValue = TestSignals.SelectedValue;
            if (selectedValue == null)
            {
                return;
            }

            if (selectedValue.Equals(SampleProject.Properties.Resources.MultiSign))
            {
                // マルチサインの時
                UpdateMultiSignModeVisibility();
            }
            else
            {
                // マルチサイン以外の時
                UpdateNotMultiSignModeVisibility();
            }
        }

        /// <summary>
        /// Both arguments are nullable so the method can also be called directly. The selected
        /// value is unboxed as a KeyValuePair whose Key is the display text. When a list is empty,
        /// FirstOrDefault gives a default pair with a null Key, and the Key check below returns
        /// early in that case.
        /// </summary>
        private void SelectTestSignals_SelectionChanged(object? sender, SelectionChangedEventArgs? e)
        {
            // nullチェック
            if (sender is not ComboBox comboBox)
            {
                return;
            }

            // 選択された項目がnullなら終了
            if (comboBox.SelectedValue == null)
            {
                return;
            }
            // 選択されている情報を取得
            KeyValuePair<string, FftSelectTestSignals> selectedItem = (KeyValuePair<string, FftSelectTestSignals>)comboBox.SelectedValue;
            // nullならキャンセル
            if (selectedItem.Key == null)
            {
                return;
            }

            // For the two disturbance-torque signals, the signal 2 fields replace the signal 1
            // fields and get the torque unit and range. For every other signal, the signal 1
            // fields are shown instead.
            if (selectedItem.Value == FftSelectTestSignals.PreFilterDisturbanceTorque ||
                selectedItem.Value == FftSelectTestSignals.PostFilterDisturbanceTorque)
            {
                UpdateTorqueVisibility();
                UpdateTorqueTextBlock();
                UpdateTorqueRange();
            }
            else
            {
                UpdateNotTorqueVisibility();
            }

            // The enum's zero value is handled in the same way as SpeedControlCommand. Both set
            // the speed captions and the speed ranges.
            if (selectedItem.Value == default(FftSelectTestSignals) ||
                selectedItem.Value == FftSelectTestSignals.SpeedControlCommand)
            {
                UpdateSpeedTextBlock();
                UpdateSpeedRange();
            }

            if (selectedItem.Value == FftSelectTestSignals.AnalogInputCommand)
            {
                UpdateAnalogInputTextBlock();
                UpdateAnalogInputRange();
            }


            // The input-signal list depends on the test signal, so it is narrowed here and its
            // visibility is refreshed right after.
            LimitInputSignal();
            UpdateInputSignalVisibility();
        }

        private void UpdateMultiSignModeVisibility()
        {
            // mode = Multi
            FrequencyInputRequirementLabel.Visibility = Visibility.Visible;
            StartFrequencyLabel.Visibility = Visibility.Visible;
            StartFrequencyComboBox.Visibility = Visibility.Visible;
            EndFrequencyLabel.Visibility = Visibility.Visible;
            EndFrequencyComboBox.Visibility = Visibility.Visible;

            // Setting the row height to 32 or 0 together with the visibility means a hidden row
            // takes up no space in the grid.
            FrequencyInputRequirementRow.Height = new GridLength(32);
            StartFrequencyRow.Height = new GridLength(32);
            EndFrequencyRow.Height = new GridLength(32);
        }

        private void UpdateNotMultiSignModeVisibility()
        {
            // mode != Multi
            FrequencyInputRequirementLabel.Visibility = Visibility.Collapsed;
            StartFrequencyLabel.Visibility = Visibility.Collapsed;
            StartFrequencyComboBox.Visibility = Visibility.Collapsed;
            EndFrequencyLabel.Visibility = Visibility.Collapsed;
            EndFrequencyComboBox.Visibility = Visibility.Collapsed;

            FrequencyInputRequirementRow.Height = new GridLength(0);
            StartFrequencyRow.Height = new GridLength(0);
            EndFrequencyRow.Height = new GridLength(0);
        }


        #region Update Column information

        private void UpdateAnalogInputTextBlock()
        {
            // テキストブロックを更新する
            InputSignal1AmplitudeTextBlock.Text = inputSignal1AmplitudeText + analogUnit;
            InputSignal1OffsetTextBlock.Text = inputSignal1OffsetText + analogUnit;
        }

        private void UpdateAnalogInputRange()
        {
            // 入力可能範囲を更新する
            InputSignal1AmplitudeNumericBox.Minimum = 0;
            // The amplitude can be 0 to 32767 and the offset -32768 to 32767. A value already
            // outside these limits is replaced: for example, an amplitude of 40000 becomes 50.
            InputSignal1AmplitudeNumericBox.Maximum = 32767;
            InputSignal1OffsetNumericBox.Minimum = -32768;
            InputSignal1OffsetNumericBox.Maximum = 32767;

            // 入力可能値を更新
            CheckAndCollectionValue(InputSignal1AmplitudeNumericBox, 50);
            CheckAndCollectionValue(InputSignal1OffsetNumericBox, 0);
        }

        private void UpdateSpeedTextBlock()
        {
            InputSignal1AmplitudeTextBlock.Text = inputSignal1AmplitudeText + speedUnit;
            InputSignal1OffsetTextBlock.Text = inputSignal1OffsetText + speedUnit;
        }

        private void UpdateSpeedRange()
        {

            // For speed, the amplitude can be 0 to 3000 and the offset -3000 to 3000. For example,
            // an offset of 5000 is reset to 0 by the check below.
            InputSignal1AmplitudeNumericBox.Minimum = 0;
            InputSignal1AmplitudeNumericBox.Maximum = 3000;
            InputSignal1OffsetNumericBox.Minimum = -3000;
            InputSignal1OffsetNumericBox.Maximum = 3000;

            CheckAndCollectionValue(InputSignal1AmplitudeNumericBox, 50);
            CheckAndCollectionValue(InputSignal1OffsetNumericBox, 0);
        }

        private void UpdateTorqueVisibility()
        {
            // Only one set of amplitude and offset fields is visible at a time. This shows the
            // signal 2 set and collapses the signal 1 set, and UpdateNotTorqueVisibility does the
            // reverse.
            InputSignal1AmplitudeTextBlock.Visibility = Visibility.Collapsed;
            InputSignal1AmplitudeNumericBox.Visibility = Visibility.Collapsed;
            InputSignal1OffsetTextBlock.Visibility = Visibility.Collapsed;
            InputSignal1OffsetNumericBox.Visibility = Visibility.Collapsed;
            InputSignal2AmplitudeTextBlock.Visibility = Visibility.Visible;
            InputSignal2AmplitudeNumericBox.Visibility = Visibility.Visible;
            InputSignal2OffsetTextBlock.Visibility = Visibility.Visible;
            InputSignal2OffsetNumericBox.Visibility = Visibility.Visible;
        }

        private void UpdateNotTorqueVisibility()
        {
            InputSignal1AmplitudeTextBlock.Visibility = Visibility.Visible;
            InputSignal1AmplitudeNumericBox.Visibility = Visibility.Visible;
            InputSignal1OffsetTextBlock.Visibility = Visibility.Visible;
            InputSignal1OffsetNumericBox.Visibility = Visibility.Visible;
            InputSignal2AmplitudeTextBlock.Visibility = Visibility.Collapsed;
            InputSignal2AmplitudeNumericBox.Visibility = Visibility.Collapsed;
            InputSignal2OffsetTextBlock.Visibility = Visibility.Collapsed;
            InputSignal2OffsetNumericBox.Visibility = Visibility.Collapsed;
        }

        private void UpdateTorqueTextBlock()
        {
            InputSignal2AmplitudeTextBlock.Text = inputSignal2AmplitudeText + torqueUnit;
            InputSignal2OffsetTextBlock.Text = inputSignal2OffsetText + torqueUnit;
        }

        private void UpdateTorqueRange()
        {
            // The torque range is 0 to 100 for the amplitude and -100 to 100 for the offset.
            // Unlike the speed and analog ranges, the current values are not checked against these
            // limits here.
            InputSignal2AmplitudeNumericBox.Minimum = 0;
            InputSignal2AmplitudeNumericBox.Maximum = 100;
            InputSignal2OffsetNumericBox.Minimum = -100;
            InputSignal2OffsetNumericBox.Maximum = 100;
        }

        #endregion

        /// <summary>
        /// This returns null when the DataContext is missing or is not a
        /// FrequencyCharacteristicGraphVm, so every caller exits early in that case.
        /// </summary>
        private FrequencyCharacteristicGraphVm? GetDataContext()
        {
            // DataContextチェック
            if (DataContext is not FrequencyCharacteristicGraphVm viewModel)
            {
                return null;
            }

            return viewModel;
        }

        /// <summary>
        /// The view model's test-signal list is updated for the current manual mode and the
        /// extend-limited setting. The step is skipped entirely while IsForceFFTExtend is set.
        /// </summary>
        private void LimitTestSignal()
        {
            // 制限無しモードの場合は何もしない
            if (Settings.Default.IsForceFFTExtend)
            {
                return;
            }

            // nullチェック
            if (FftLimitData == null)
            {
                return;
            }

            // nullチェック
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            // マニュアルモード取得
            FftControlMode manualMode = FftLimitData.ControlMode.Value;

            // テストシグナル情報取得
            KeyValuePair<string, FftSelectTestSignals> oldSelectedItem = viewModel.SelectedSelectTestSignal;

            // テストシグナル機能制限解除
            FftMeasureManualModeLimit.UpdateSelectTestSignals(viewModel.SelectTestSignals, manualMode, Settings.Default.IsFftExtendLimited);

            // 初期化されたテストシグナル情報が見つからないor初期化されていない場合は最初の要素を設定する
            bool exists = viewModel.SelectTestSignals.Any(x => x.Value == oldSelectedItem.Value);
            // The old selection is matched by its enum value, not by the whole pair. If it is
            // gone, the first item is selected, or the default pair if the list is empty.
            viewModel.SelectedSelectTestSignal = exists ? oldSelectedItem : viewModel.SelectTestSignals.FirstOrDefault();
        }

        private void UpdateTestSignalVisibility()
        {
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            // The label and the combo box are shown only when at least one test signal remains.
            bool isVisible = viewModel.SelectTestSignals.Count > 0;

            // テストシグナル用部品の可視性設定
            Visibility visible = isVisible ? Visibility.Visible : Visibility.Collapsed;
            SelectTestSignalsLabel.Visibility = visible;
            SelectTestSignals.Visibility = visible;
        }

        /// <summary>
        /// The input-signal list is narrowed for the pair of manual mode and test signal, both
        /// taken from FftLimitData rather than from the view model's current selection.
        /// </summary>
        private void LimitInputSignal()
        {
            // 制限無しモードの場合は何もしない
            if (Settings.Default.IsForceFFTExtend)
            {
                return;
            }

            // nullチェック
            if (FftLimitData == null)
            {
                return;
            }

            // nullチェック
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            // マニュアルモード取得
            FftControlMode manualMode = FftLimitData.ControlMode.Value;

            // テストシグナル取得
            FftSelectTestSignals testSignal = FftLimitData.SelectTestSignal.Value;

            // 入力信号情報取得
            KeyValuePair<string, FftInputSignals> oldSelectedItem = viewModel.SelectedInputSignal;

            // 制御信号の情報をタプルで取得
            Tuple<FftControlMode, FftSelectTestSignals> limitSignals = Tuple.Create(manualMode, testSignal);
            
            // 入力信号機能制限解除
            FftMeasureManualModeLimit.UpdateInputSignals(viewModel.InputSignals, limitSignals, Settings.Default.IsFftExtendLimited);

            // 初期化された入力信号情報が見つからないor初期化されていない場合は最初の要素を設定する
            bool exists = viewModel.InputSignals.Any(x => x.Value == oldSelectedItem.Value);
            // The same keep-or-fall-back rule as for test signals is used, so the selected input
            // signal is always one that is in the list, or the default pair when the list is
            // empty.
            viewModel.SelectedInputSignal = exists ? oldSelectedItem : viewModel.InputSignals.FirstOrDefault();
        }

        private void UpdateInputSignalVisibility()
        {
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            bool isVisible = viewModel.InputSignals.Count > 0;

            // 入力信号用部品の可視性設定
            Visibility visible = isVisible ? Visibility.Visible : Visibility.Collapsed;
            InputSignalsLabel.Visibility = visible;
            InputSignalsComboBox.Visibility = visible;
        }

        private void InputSignalsComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // An input-signal change narrows the output signals and then sets how many output
            // combo boxes are shown, which completes the chain of handlers.
            LimitOutputSignal();
            UpdateOutputSignalVisibility();
        }

        /// <summary>
        /// The output list is narrowed using three values from FftLimitData: manual mode, test
        /// signal and input signal.
        /// </summary>
        private void LimitOutputSignal()
        {
            // 制限無しモードの場合は何もしない
            if (Settings.Default.IsForceFFTExtend)
            {
                return;
            }

            // nullチェック
            if (FftLimitData == null)
            {
                return;
            }

            // nullチェック
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            // マニュアルモード取得
            FftControlMode manualMode = FftLimitData.ControlMode.Value;

            // テストシグナル取得
            FftSelectTestSignals testSignal = FftLimitData.SelectTestSignal.Value;

            // 入力信号取得
            FftInputSignals selectedInputSignal = FftLimitData.InputSignal.Value;

            // 出力信号情報(1つ目) 取得
            KeyValuePair<string, FftOutputSignals> oldSelectedItem1 = viewModel.SelectedOutput1Signal;

            // 出力信号情報(2つ目) 取得
            KeyValuePair<string, FftOutputSignals> oldSelectedItem2 = viewModel.SelectedOutput2Signal;

            // 制御信号の情報をタプルで取得
            Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals> limitSignals = Tuple.Create(manualMode, testSignal, selectedInputSignal);
            
            // 出力信号機能制限解除
            FftMeasureManualModeLimit.UpdateOutputSignals(viewModel.OutputSignals, limitSignals, Settings.Default.IsFftExtendLimited);

            // 初期化された出力信号情報が見つからないor初期化されていない場合は最初の要素を設定する
            bool exists1 = viewModel.OutputSignals.Any(x => x.Value == oldSelectedItem1.Value);
            // Each of the two output selections is checked separately, so both can fall back to
            // the same first item.
            viewModel.SelectedOutput1Signal = exists1 ? oldSelectedItem1 : viewModel.OutputSignals.FirstOrDefault();
            bool exists2 = viewModel.OutputSignals.Any(x => x.Value == oldSelectedItem2.Value);
            viewModel.SelectedOutput2Signal = exists2 ? oldSelectedItem2 : viewModel.OutputSignals.FirstOrDefault();
        }

        private void UpdateOutputSignalVisibility()
        {
            FrequencyCharacteristicGraphVm? viewModel = GetDataContext();
            if (viewModel == null)
            {
                return;
            }

            // 出力信号1の表示
            Visibility output1DockpanelVisible = viewModel.OutputSignals.Count > 1 ? Visibility.Visible : Visibility.Collapsed;

            // 出力信号2の表示
            Visibility output2DockpanelVisible = viewModel.OutputSignals.Count >= 3 ? Visibility.Visible : Visibility.Collapsed;

            // 出力信号ラベルと出力信号1の表示
            Visibility lableAndOutput1DockpanelVisible = output1DockpanelVisible;

            // 出力信号用部品の可視性設定
            OutputSignalsLabel.Visibility = lableAndOutput1DockpanelVisible;
            OutputSignal1ComboBox.Visibility = output1DockpanelVisible;
            OutputSignal2ComboBox.Visibility = output2DockpanelVisible;
        }

        /// <summary>
        /// This sets the first layout. The speed captions and ranges are set by default, and then
        /// the signal 1 or signal 2 fields are shown depending on the test signal in FftLimitData.
        /// </summary>
        private void InitControlVisibility()
        {
            // モードの可視性設定
            UpdateSignModeVisibility();

            // Speedのテキストを最初から入れておく
            UpdateSpeedTextBlock();
            UpdateSpeedRange();

            // Without limit data the test signal is unknown, so the signal 1 fields are shown by
            // default.
            if (FftLimitData == null) 
            {
                // 表示初期化でのDataContextがnullになる可能性があるためチェックする
                UpdateNotTorqueVisibility();
                return; 
            }
            // テストシグナルの可視性設定
            if (FftLimitData.SelectTestSignal.Value == FftSelectTestSignals.PreFilterDisturbanceTorque ||
                FftLimitData.SelectTestSignal.Value == FftSelectTestSignals.PostFilterDisturbanceTorque)
            {
                UpdateTorqueVisibility();
                UpdateTorqueTextBlock();
                UpdateTorqueRange();
            }
            else
            {
                UpdateNotTorqueVisibility();
            }

        }

        #endregion
        #region GUI Action

        /// <summary>
        /// The value is kept if it lies within Minimum and Maximum, both ends included. Otherwise
        /// it is replaced with the given default, so the range must be set before this is called.
        /// </summary>
        private void CheckAndCollectionValue(NumericBox numericBox, int defaultValue)
        {
            if ((numericBox.Minimum <= numericBox.IntValue) && (numericBox.Maximum >= numericBox.IntValue))
            {
                return;
            }

            numericBox.IntValue = defaultValue;
        }

        #endregion
    }
}
