/*
 * Holds the outcome of one tuning run: tuned parameters with their values from before tuning, the
 * chosen tuning settings, two monitor snapshots, waveform and frequency data, amplifier and motor
 * names, the measurement time and the stability margin. TuningResultMonitors can be filled from an
 * AutoTuningInfo, forcing each integer value into short range on the way in. Its display
 * properties convert between the stored raw counts and display units by dividing or multiplying by
 * 5 or 10. A7TuningResultDatas converts its estimated values for display by a factor of 0.1. The
 * three Parameter properties at the end ask WelvarexManager.Instance for the parameter list of the
 * amplifier named by ResultWaveGraphicData.AmpProductId on every read, and pick one entry by group
 * and number.
 */
using System;
using System.Collections.ObjectModel;
using System.Linq;
using SampleProject.Model.A6Tuning;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// A7調整結果
    /// </summary>
    public class A7TuningResult
    {
        /// <summary>
        /// パラメータのリスト
        /// </summary>
        public ObservableCollection<A7TuningResultParams> Params { get; set; } = new ObservableCollection<A7TuningResultParams>();

        /// <summary>
        /// パラメータセーブ用リスト
        /// </summary>
        public ObservableCollection<A7TuningResultParams> SaveParams { get; set; } = new ObservableCollection<A7TuningResultParams>();

        /// <summary>
        /// 調整結果のデータ
        /// </summary>
        public A7TuningResultDatas Datas { get; set; } = new A7TuningResultDatas();

        /// <summary>
        /// 調整経過のモニタ
        /// </summary>
        public TuningResultMonitors Monitors { get; set; } = new TuningResultMonitors();

        /// <summary>
        /// ステップ3調整経過の結果モニタ
        /// </summary>
        public TuningResultMonitors Step3Monitors { get; set; } = new TuningResultMonitors();

        /// <summary>
        /// A7調整結果パラメータ
        /// </summary>
        public class A7TuningResultParams
        {
            /// <summary>
            /// パラメータ
            /// </summary>
            public Parameter Parameter { get; set; }

            /// <summary>
            /// 調整前値
            /// </summary>
            public long BeforeValue { get; set; }
        }

        /// <summary>
        /// 調整経過モニタ
        /// </summary>
        public class TuningResultMonitors
        {
            /// <summary>
            /// Leaves every monitor value at zero; the Monitors and Step3Monitors initializers use
            /// this form, so a new result starts with two empty snapshots.
            /// </summary>
            public TuningResultMonitors()
            {
            }

            /// <summary>
            /// Copies one AutoTuningInfo snapshot into the monitor fields. Fields declared as short
            /// go through IntToShort, so out-of-range counts saturate instead of wrapping. Fields
            /// declared as int are copied as they are.
            /// </summary>
            public TuningResultMonitors(AutoTuningInfo autoTuningInfo)
            {
                // Saturating copy: a TestNo of 40000 is stored as 32767, and -40000 is stored as
                // -32768.
                TrialCount = IntToShort(autoTuningInfo.TestNo);
                // InertiaRatio is an int here, so it needs no clamping.
                InertiaRatio = autoTuningInfo.InertiaRatio;
                UnbalancedLoad = IntToShort(autoTuningInfo.UnbalancedLoad);
                DynamicFrictionTorque = IntToShort(autoTuningInfo.DynamicFrictionTorque);
                ViscousFrictionTorque = IntToShort(autoTuningInfo.ViscousFrictionTorque);
                ResonanceFrequency = IntToShort(autoTuningInfo.ResonanceFrequency);
                VibrationFrequency = IntToShort(autoTuningInfo.VibrationFrequency);
                Movement = autoTuningInfo.CommandMovement;
                // The operation pattern values MaxSpeed, AccelerationAndDecelerationTime and
                // WaitTime are not taken from the source; they are zeroed here.
                MaxSpeed = 0;
                AccelerationAndDecelerationTime = 0;
                WaitTime = 0;
                CommandTime = IntToShort(autoTuningInfo.CommandTime);
                CommandSpeedMax = IntToShort(autoTuningInfo.CommandSpeedMax);
                CommandSpeedMin = IntToShort(autoTuningInfo.CommandSpeedMin);
                CommandMovement = autoTuningInfo.CommandMovement;
                StabilizationTime = IntToShort(autoTuningInfo.StabilizationTime);
                OverShooot = IntToShort(autoTuningInfo.OverShoot);
                OverInpNum = IntToShort(autoTuningInfo.CoinNum);
                VibrationLevel = IntToShort(autoTuningInfo.OscingLevel);
                // The load ratio is multiplied by 5 before clamping, to match the divide-by-5 in
                // DisplayLoadRatio. A source ratio of 37 is stored as 185 and displays as 37.0.
                // Any ratio from 6554 upward clamps to 32767, which displays as 6553.4.
                LoadRatio = IntToShort(autoTuningInfo.LoadRatio * 5);
                Tact = IntToShort(autoTuningInfo.TactTime);
                ZeroSpeedNum = IntToShort(autoTuningInfo.ZeroSpeedNum);
                MotorSpeedMax = IntToShort(autoTuningInfo.MotorSpeedMax);
                MotorSpeedMin = IntToShort(autoTuningInfo.MotorSpeedMin);
                TorqueMax = IntToShort(autoTuningInfo.TorqueMax);
                TorqueMin = IntToShort(autoTuningInfo.TorqueMin);
                // The position deviations are int on both sides, so they are copied unclamped,
                // like InertiaRatio.
                PositionDeviationMax = autoTuningInfo.PositionDeviationMax;
                PositionDeviationMin = autoTuningInfo.PositionDeviationMin;
                SlightVibrationNum = IntToShort(autoTuningInfo.SlightVibrationNum);
                StabilizationOverInpNum = IntToShort(autoTuningInfo.StabilizationOverInpNum);
                // RegenerationLoadRate has no source field here and is always zero after this
                // constructor.
                RegenerationLoadRate = 0;
            }

            /// <summary>
            /// 試行No/試行回数
            /// </summary>
            public short TrialCount { get; set; }

            /// <summary>
            /// イナーシャ比
            /// </summary>
            public int InertiaRatio { get; set; }

            /// <summary>
            /// アンバランス負荷
            /// </summary>
            public short UnbalancedLoad { get; set; }

            /// <summary>
            /// 動摩擦トルク
            /// </summary>
            public short DynamicFrictionTorque { get; set; }

            /// <summary>
            /// 粘性摩擦
            /// </summary>
            public short ViscousFrictionTorque { get; set; }

            /// <summary>
            /// 共振周波数
            /// </summary>
            public short ResonanceFrequency { get; set; }

            /// <summary>
            /// 振動周波数
            /// </summary>
            public short VibrationFrequency { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 移動量
            /// </summary>
            public int Movement { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 最高速度
            /// </summary>
            public short MaxSpeed { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 加減速時間
            /// </summary>
            public short AccelerationAndDecelerationTime { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 待ち時間
            /// </summary>
            public short WaitTime { get; set; }

            /// <summary>
            /// 指令駆動時間
            /// </summary>
            public short CommandTime { get; set; }

            /// <summary>
            /// 指令速度(正側)
            /// </summary>
            public short CommandSpeedMax { get; set; }

            /// <summary>
            /// 指令速度(負側)
            /// </summary>
            public short CommandSpeedMin { get; set; }

            /// <summary>
            /// 指令駆動量最大
            /// </summary>
            public int CommandMovement { get; set; }

            /// <summary>
            /// 整定時間
            /// </summary>
            public short StabilizationTime { get; set; }

            /// <summary>
            /// オーバーシュート量
            /// </summary>
            public short OverShooot { get; set; }

            /// <summary>
            /// 位置決め完了時間
            /// </summary>
            public short OverInpNum { get; set; }

            /// <summary>
            /// 振動レベル
            /// </summary>
            public short VibrationLevel { get; set; }

            /// <summary>
            /// 負荷率
            /// </summary>
            public short LoadRatio { get; set; }

            /// <summary>
            /// 応答時間
            /// </summary>
            public short Tact { get; set; }

            /// <summary>
            /// ゼロ速停止時間
            /// </summary>
            public short ZeroSpeedNum { get; set; }

            /// <summary>
            /// モータ回転速度最大
            /// </summary>
            public short MotorSpeedMax { get; set; }

            /// <summary>
            /// モータ回転速度最小
            /// </summary>
            public short MotorSpeedMin { get; set; }

            /// <summary>
            /// トルク指令最大
            /// </summary>
            public short TorqueMax { get; set; }

            /// <summary>
            /// トルク指令最小
            /// </summary>
            public short TorqueMin { get; set; }

            /// <summary>
            /// 位置偏差最大
            /// </summary>
            public int PositionDeviationMax { get; set; }

            /// <summary>
            /// 位置偏差最小
            /// </summary>
            public int PositionDeviationMin { get; set; }

            /// <summary>
            /// ちょい振動数
            /// </summary>
            public short SlightVibrationNum { get; set; }

            /// <summary>
            /// 整定中位置偏差
            /// </summary>
            public short StabilizationOverInpNum { get; set; }

            /// <summary>
            /// 回生負荷率
            /// </summary>
            public short RegenerationLoadRate { get; set; }

            //
            // 下記プロパティは、上記Shortに対しての表示用プロパティ
            // 計算結果を格納
            //

            /// <summary>
            /// 表示用アンバランス負荷
            /// </summary>
            public double DisplayUnbalancedLoad
            {
                // Dividing by 5.0 forces floating division, so a stored 7 reads as 1.4 rather than
                // 1.
                get => UnbalancedLoad / 5.0;
                // Multiplies by 5, and the cast to short truncates toward zero. Writing 1.23 gives
                // 6.15, which is stored as 6 and reads back as 1.2, so only steps of 0.2 survive a
                // round trip.
                set => UnbalancedLoad = (short)(value * 5);
            }

            /// <summary>
            /// 表示用動摩擦トルク
            /// </summary>
            public double DisplayDynamicFrictionTorque
            {
                // Uses the same divide-by-5 scaling as DisplayUnbalancedLoad.
                get => DynamicFrictionTorque / 5.0;
                // Truncates like the unbalanced load setter: 0.5 is stored as 2 and reads back as
                // 0.4.
                set => DynamicFrictionTorque = (short)(value * 5);
            }

            /// <summary>
            /// 表示用粘性摩擦
            /// </summary>
            public double DisplayViscousFrictionTorque
            {
                // Uses the same divide-by-5 scaling as the other torque display values.
                get => ViscousFrictionTorque / 5.0;
                // Multiplies by 5 and truncates toward zero when cast to short.
                set => ViscousFrictionTorque = (short)(value * 5);
            }

            /// <summary>
            /// 表示用振動周波数
            /// </summary>
            public short DisplayVibrationFrequency
            {
                // Integer division, unlike the other getters: a stored 1234 reads as 123, so the
                // last digit is dropped.
                get => (short)(VibrationFrequency / 10);
                // Multiplies by 10, so writing 123 stores 1230. Reading and writing back therefore
                // loses the last digit of the raw value.
                set => VibrationFrequency = (short)(value * 10);
            }

            /// <summary>
            /// 表示用振動レベル
            /// </summary>
            public double DisplayVibrationLevel
            {
                // Raw level counts become display units by dividing by 5.0; 12 reads as 2.4.
                get => VibrationLevel / 5.0;
                // Multiplies by 5 and truncates, so 2.45 becomes 12.25 and is stored as 12.
                set => VibrationLevel = (short)(value * 5);
            }

            /// <summary>
            /// 表示用負荷率
            /// </summary>
            public double DisplayLoadRatio
            {
                // Reverses the multiply-by-5 applied to LoadRatio in the AutoTuningInfo
                // constructor.
                get => LoadRatio / 5.0;
                // Stores the display ratio times five, truncated; 37.3 becomes 186.5 and is stored
                // as 186.
                set => LoadRatio = (short)(value * 5);
            }

            /// <summary>
            /// 表示用トルク指令最大
            /// </summary>
            public double DisplayTorqueMax
            {
                // Uses the same divide-by-5 scaling as the other torque values; a stored -15 reads
                // as -3.0.
                get => TorqueMax / 5.0;
                // Multiplies by 5, and the cast to short truncates toward zero, also for negative
                // values.
                set => TorqueMax = (short)(value * 5);
            }

            /// <summary>
            /// 表示用トルク指令最小
            /// </summary>
            public double DisplayTorqueMin
            {
                // Same scaling as DisplayTorqueMax, applied to the minimum torque command.
                get => TorqueMin / 5.0;
                // Multiplies by 5 and truncates toward zero before storing.
                set => TorqueMin = (short)(value * 5);
            }

            /// <summary>
            /// Int->Shortへの変換
            /// </summary>
            /// <param name="intValue">Int型の値</param>
            /// <returns>変換した値</returns>
            private short IntToShort(int intValue)
            {
                // Saturating narrowing: values outside short range are pinned to the nearest bound
                // instead of wrapping.
                short result;

                // Values above 32767 are checked first; 70000 returns 32767.
                if (intValue > short.MaxValue)
                {
                    result = short.MaxValue;
                }
                else if (intValue < short.MinValue)
                {
                    // Values below -32768 become -32768; -70000 returns -32768.
                    result = short.MinValue;
                }
                else
                {
                    // The value is known to be in range here, so the cast is exact.
                    result = (short)intValue;
                }

                return result;
            }
            
        }

        /// <summary>
        /// A7調整結果のデータ
        /// </summary>
        public class A7TuningResultDatas
        {
            /// <summary>
            /// 用途
            /// </summary>
            public string Usage { get; set; }

            /// <summary>
            /// 位置決め精度[pulse]
            /// </summary>
            public int PositioningAccuracy { get; set; }

            /// <summary>
            /// 整定時間[0.1msec]
            /// </summary>
            public short TargetSettlingTime { get; set; }

            /// <summary>
            /// 整定時間判定条件
            /// </summary>
            public string SettlingTimeCountCondition { get; set; }

            /// <summary>
            /// 許容可能な指令のオーバーシュート量
            /// </summary>
            public short AllowableOvershootAmount { get; set; }

            /// <summary>
            /// ゲイン余裕度(%)
            /// </summary>
            public short StabilityMargin { get; set; }

            /// <summary>
            /// 推定開始の設定
            /// </summary>
            public short AdjustmentStartSetting { get; set; }

            /// <summary>
            /// 動作前に行っていた処理
            /// </summary>
            public string PreOperation { get; set; }

            /// <summary>
            /// モータ速度安定化処理
            /// </summary>
            public string RecoveryAction { get; set; }

            /// <summary>
            /// イナーシャ比の推定方法
            /// </summary>
            public string InertiaRatio { get; set; }

            /// <summary>
            /// アンバランス負荷軽減の機能
            /// </summary>
            public string UnevenLoadCompensation { get; set; }

            /// <summary>
            /// 動摩擦の補正量の推定方法
            /// </summary>
            public string DynamicFrictionCompensation { get; set; }

            /// <summary>
            /// 粘性摩擦補償の補正量の推定方法
            /// </summary>
            public string ViscousFrictionCompensation { get; set; }

            /// <summary>
            /// 機械剛性の初期値
            /// </summary>
            public string RTATMachineStiffnessSetting { get; set; }

            /// <summary>
            /// FF機械剛性の初期値
            /// </summary>
            public string RTATFFStiffnessSetting { get; set; }

            /// <summary>
            /// ノッチフィルタ1
            /// </summary>
            public string Notch { get; set; }

            /// <summary>
            /// 制振フィルタ1
            /// </summary>
            public string FirstDampingFilter { get; set; }

            /// <summary>
            /// 制振フィルタ2
            /// </summary>
            public string SecondDampingFilter { get; set; }

            /// <summary>
            /// 外乱抑制
            /// </summary>
            public string LoadFluctuationSuppression { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 移動量
            /// </summary>
            public int Movement { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 最高速度
            /// </summary>
            public short MaxSpeed { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 加減速時間
            /// </summary>
            public short AccelerationAndDecelerationTime { get; set; }

            /// <summary>
            /// オペレーションパターン
            /// 待ち時間
            /// </summary>
            public short WaitTime { get; set; }

            /// <summary>
            /// 許容振動レベル
            /// </summary>
            public short AllowableVibrationLevel { get; set; }

            /// <summary>
            /// 動作範囲上限
            /// </summary>
            public int OperatingRangeUpperLimit { get; set; }

            /// <summary>
            /// 動作範囲下限
            /// </summary>
            public int OperatingRangeLowerLimit { get; set; }

            /// <summary>
            /// 許容最高速度[r/min]
            /// </summary>
            public short AllowableMaximumSpeed { get; set; }

            /// <summary>
            /// 許容最大トルク[%]
            /// </summary>
            public short AllowableMaximumTorque { get; set; }

            /// <summary>
            /// イナーシャ比[%] 推定値
            /// </summary>
            public int InertiaRatioValue { get; set; }

            /// <summary>
            /// アンバランス負荷[0.1%] 推定値
            /// </summary>
            public short UnbalancedLoadValue { get; set; }

            /// <summary>
            /// 動摩擦トルク補正量[0.1%] 推定値
            /// </summary>
            public short DynamicFrictionTorqueValue { get; set; }

            /// <summary>
            /// 粘性摩擦補正量[0.1%/(10000r/min)] 推定値
            /// </summary>
            public double ViscousFrictionTorqueValue { get; set; }

            /// <summary>
            /// 表示用アンバランス負荷[%] 推定値
            /// </summary>
            public short DisplayUnbalancedLoad
            {
                // Multiplies by 0.1 and truncates toward zero: a stored 125 displays as 12, and
                // -125 displays as -12, so the tenths digit is dropped.
                get => (short)(UnbalancedLoadValue * 0.1);
                // Dividing by 0.1 scales the whole-percent value back by about ten before
                // truncation, so writing 12 stores about 120. The tenths lost in the getter are
                // not restored.
                set => UnbalancedLoadValue = (short)(value / 0.1);
            }

            /// <summary>
            /// 表示用動摩擦トルク補正量[%] 推定値
            /// </summary>
            public short DisplayDynamicFrictionTorque
            {
                // Same tenth scaling and truncation as DisplayUnbalancedLoad.
                get => (short)(DynamicFrictionTorqueValue * 0.1);
                // Scales by about ten and truncates to short, so the stored value is a whole
                // number of tenths.
                set => DynamicFrictionTorqueValue = (short)(value / 0.1);
            }

            /// <summary>
            /// 表示用粘性摩擦補正量[%/(1000r/min)] 推定値 
            /// </summary>
            public double DisplayViscousFrictionTorque
            {
                // Both sides are double, so, unlike the two properties above, nothing is
                // truncated; 15 reads as 1.5.
                get => ViscousFrictionTorqueValue * 0.1;
                // Dividing by 0.1 stores about ten times the display value, with no rounding to a
                // whole number.
                set => ViscousFrictionTorqueValue = value / 0.1;
            }
        }

        /// <summary>
        /// 調整結果の波形プロパティ
        /// </summary>
        public WaveGraphicData ResultWaveGraphicData { get; set; }

        /// <summary>
        /// 調整結果の周波数特性
        /// </summary>
        public FrequencyData ResultFrequencyData { get; set; }

        /// <summary>
        /// 計測日
        /// </summary>
        public DateTime MesurementDate { get; set; }

        /// <summary>
        /// アンプ製品名
        /// </summary>
        public string AmpProductName { get; set; }

        /// <summary>
        /// アンプ品番
        /// </summary>
        public string AmpSerialName { get; set; }

        /// <summary>
        /// モータ製品名
        /// </summary>
        public string MotorProductName { get; set; }

        /// <summary>
        /// モータ品番
        /// </summary>
        public string MotorSerialNo { get; set; }


        /// <summary>
        /// 安定余裕
        /// </summary>
        public FrequencyData.StabilityMarginData StabilityMargin { get; set; }

        /// <summary>
        /// イナーシャ比
        /// </summary>
        public Parameter InertiaRatio
        {
            // This Parameter lookup is separate from the int InertiaRatio in TuningResultMonitors
            // and the string InertiaRatio in A7TuningResultDatas.
            get
            {
                // The parameter list is fetched again on every read, for the amplifier recorded in
                // ResultWaveGraphicData; nothing is cached in this object.
                var parameters = WelvarexManager.Instance.GetParameterDB(ResultWaveGraphicData.AmpProductId);

                // Returns null when no parameter list comes back for that amplifier id.
                if (parameters == null)
                {
                    return null;
                }

                // Picks the entry with Assrotment 0 and No 4. FirstOrDefault gives null when there
                // is no match, and the first one when there are duplicates.
                return parameters.Where(x => x.Assrotment == 0 && x.No == 4).FirstOrDefault();
            }
        }

        /// <summary>
        /// 移動量
        /// </summary>
        public Parameter MoveRange
        {
            // Fetches the list again on every read, like InertiaRatio, keyed by
            // ResultWaveGraphicData.AmpProductId.
            get
            {
                // The amplifier id comes from the waveform data, so ResultWaveGraphicData has to
                // be assigned before this property is read.
                var parameters = WelvarexManager.Instance.GetParameterDB(ResultWaveGraphicData.AmpProductId);

                // A missing list makes the property return null, not throw.
                if (parameters == null)
                {
                    return null;
                }

                // Selects the entry with Assrotment 4 and No 31; it is null when absent.
                return parameters.Where(x => x.Assrotment == 4 && x.No == 31).FirstOrDefault();
            }
        }

        /// <summary>
        /// 過速度検出値
        /// </summary>
        public Parameter OverSpeedLevel
        {
            // Re-queries the parameter list on each access, like the two properties above.
            get
            {
                // Uses the same amplifier id source as InertiaRatio and MoveRange.
                var parameters = WelvarexManager.Instance.GetParameterDB(ResultWaveGraphicData.AmpProductId);

                // Returns null when no list exists for the amplifier.
                if (parameters == null)
                {
                    return null;
                }

                // The literal 05 is decimal 5, since C# has no octal literals, so this matches
                // Assrotment 5 and No 13.
                return parameters.Where(x => x.Assrotment == 05 && x.No == 13).FirstOrDefault();
            }
        }
    }
}
