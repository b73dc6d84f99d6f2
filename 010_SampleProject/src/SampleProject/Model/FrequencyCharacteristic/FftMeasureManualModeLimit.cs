/*
 * Works out which choices a frequency-response measurement screen may offer, in four dependent
 * steps: control mode, test signal, input signal and output signal. A static constructor fills
 * fixed tables once. Control modes come from the first predicate over three parameter values that
 * returns true; each later step is a dictionary lookup keyed on the choices already made, as an
 * enum or a Tuple of enums. Each Update method clears the caller's ObservableCollection and picks
 * a normal, limited or maker-mode table from the flag it is given and
 * WelvarexManager.Instance.IsMakerMode. It then refills the collection with display-name and value
 * pairs, skipping values with no display name. A caller therefore refreshes each later list after
 * an earlier choice changes, passing those earlier choices in.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;

namespace SampleProject.Model.FrequencyCharacteristic
{
    /// <summary>
    /// 対象項目の値を取得して実行可能な機能を取得する
    /// </summary>
    public class FftMeasureManualModeLimit
    {
        #region フィールド

        #region 制御条件

        /// <summary>
        /// <see cref="FftControlMode"/>の制御条件
        /// </summary>
        /// <remarks>
        /// 制御条件は複数存在し、<see cref="Func{T,TResult}"/>の条件(制御条件)を<see cref="List{T}"/>の項目に追加する
        /// </remarks>
        private static readonly List<Tuple<Func<long, long, long, bool>, List<FftControlMode>>> FftControlModeConditions;

        /// <summary>
        /// <see cref="FftControlMode"/>の制御条件(制限付き)
        /// </summary>
        /// <remarks>
        /// 制御条件は複数存在し、<see cref="Func{T,TResult}"/>の条件(制御条件)を<see cref="List{T}"/>の項目に追加する
        /// </remarks>
        private static readonly List<Tuple<Func<long, long, long, bool>, List<FftControlMode>>> FftControlModeConditionsLimited;

        /// <summary>
        /// <see cref="FftSelectTestSignals"/>の制御条件
        /// </summary>
        private static readonly Dictionary<FftControlMode, List<FftSelectTestSignals>> FftSelectTestSignalConditions;

        /// <summary>
        /// <see cref="FftSelectTestSignals"/>の制御条件(制限付き)
        /// </summary>
        private static readonly Dictionary<FftControlMode, List<FftSelectTestSignals>> FftSelectTestSignalConditionsLimited;

        /// <summary>
        /// <see cref="FftSelectTestSignals"/>の制御条件(メーカーモード)
        /// </summary>
        private static readonly Dictionary<FftControlMode, List<FftSelectTestSignals>> FftSelectTestSignalMakerConditions;

        /// <summary>
        /// <see cref="FftInputSignals"/>の制御条件
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>> FftInputSignalConditions;

        /// <summary>
        /// <see cref="FftInputSignals"/>の制御条件(制限付き)
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>> FftInputSignalConditionsLimited;

        /// <summary>
        /// <see cref="FftInputSignals"/>の制御条件(メーカーモード)
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>> FftInputSignalMakerConditions;

        /// <summary>
        /// <see cref="FftOutputSignals"/>の制御条件
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>> FftOutputSignalConditions;

        /// <summary>
        /// <see cref="FftOutputSignals"/>の制御条件(制限付き)
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>> FftOutputSignalConditionsLimited;

        /// <summary>
        /// <see cref="FftOutputSignals"/>の制御条件(メーカーモード)
        /// </summary>
        private static readonly Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>> FftOutputSignalMakerConditions;

        #endregion

        #endregion

        #region プロパティ

        /// <summary>
        /// フィルタ名（条件）
        /// </summary>
        public KeyValuePair<string, FftControlMode> ControlMode { get; set; }
        /// <summary>
        /// テスト信号種類（条件）
        /// </summary>
        public KeyValuePair<string, FftSelectTestSignals> SelectTestSignal { get; set; }
        /// <summary>
        /// 入力信号（条件）
        /// </summary>
        public KeyValuePair<string, FftInputSignals> InputSignal { get; set; }

        #endregion

        #region コンストラクタ

        /// <summary>
        /// 制御条件を初期化
        /// </summary>
        static FftMeasureManualModeLimit()
        {
            // FftControlMode の制御条件
            FftControlModeConditions = new List<Tuple<Func<long, long, long, bool>, List<FftControlMode>>>
            {
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 0 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.PositionLoop, FftControlMode.VelocityLoop, FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 1 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.PositionLoop2Dof, FftControlMode.PositionLoop, FftControlMode.VelocityLoop, FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 0 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.PositionLoop, FftControlMode.PositionLoopExtend, FftControlMode.VelocityLoop, FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 1 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.PositionLoop2Dof, FftControlMode.PositionLoop, FftControlMode.PositionLoopExtend, FftControlMode.VelocityLoop, FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 6 && pr022 == 0 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.FullClosedLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 6 && pr022 == 1 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.FullClosedLoop2Dof, FftControlMode.FullClosedLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 6 && pr022 == 0 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.FullClosedLoopExtend, FftControlMode.FullClosedLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 6 && pr022 == 1 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.FullClosedLoop2Dof, FftControlMode.FullClosedLoopExtend, FftControlMode.FullClosedLoop }),
            };

            // FftControlMode の制御条件(制限付き)
            FftControlModeConditionsLimited = new List<Tuple<Func<long, long, long, bool>, List<FftControlMode>>>
            {
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 0 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 1 && pr628 != 5 && pr628 != 6),
                    new List<FftControlMode> { FftControlMode.PositionLoop2Dof, FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 0 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.TorqueLoop }),
                Tuple.Create(
                    new Func<long, long, long, bool>((pr001, pr022, pr628) => pr001 == 0 && pr022 == 1 && (pr628 == 5 || pr628 == 6)),
                    new List<FftControlMode> { FftControlMode.PositionLoop2Dof, FftControlMode.TorqueLoop }),
            };

            // FftSelectTestSignals の制御条件
            FftSelectTestSignalConditions = new Dictionary<FftControlMode, List<FftSelectTestSignals>>
            {
                { FftControlMode.PositionLoop2Dof, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.FullClosedLoop2Dof, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.PositionLoopExtend, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.FullClosedLoopExtend, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.PositionLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueCommand } },
                { FftControlMode.FullClosedLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.VelocityCommand } },
                { FftControlMode.VelocityLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueCommand } },
                { FftControlMode.TorqueLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueCommand, FftSelectTestSignals.TorqueAddition } },
            };

            // FftSelectTestSignals の制御条件(制限付き)
            FftSelectTestSignalConditionsLimited = new Dictionary<FftControlMode, List<FftSelectTestSignals>>
            {
                { FftControlMode.PositionLoop2Dof, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.TorqueLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition } },
            };

            // FftSelectTestSignals の制御条件(メーカーモード)
            FftSelectTestSignalMakerConditions = new Dictionary<FftControlMode, List<FftSelectTestSignals>>
            {
                { FftControlMode.PositionLoop2Dof, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.FullClosedLoop2Dof, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.PositionLoopExtend, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.FullClosedLoopExtend, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueAddition, FftSelectTestSignals.VelocityAddition } },
                { FftControlMode.PositionLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueCommand, FftSelectTestSignals.TorqueAddition } },
                { FftControlMode.FullClosedLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.PositionCommand, FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueAddition } },
                { FftControlMode.VelocityLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.VelocityCommand, FftSelectTestSignals.TorqueCommand, FftSelectTestSignals.TorqueAddition } },
                { FftControlMode.TorqueLoop, new List<FftSelectTestSignals> { FftSelectTestSignals.TorqueCommand, FftSelectTestSignals.TorqueAddition } },
            };

            // FftInputSignals の制御条件
            FftInputSignalConditions = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput } },
            };

            // FftInputSignals の制御条件(制限付き)
            FftInputSignalConditionsLimited = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput } },
            };

            // FftInputSignals の制御条件(メーカーモード)
            FftInputSignalMakerConditions = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals>, List<FftInputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition), new List<FftInputSignals> { FftInputSignals.VelocityAdditionInput, FftInputSignals.VelocityAdditionFeedback } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand, FftInputSignals.PositionCommandMotor } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.PositionCommand), new List<FftInputSignals> { FftInputSignals.PositionCommand, FftInputSignals.PositionCommandFullClosed } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.VelocityCommand), new List<FftInputSignals> { FftInputSignals.VelocityCommand, FftInputSignals.VelocityCommandFullClosed } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput, FftInputSignals.TorqueAdditionFeedback } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueCommand), new List<FftInputSignals> { FftInputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition), new List<FftInputSignals> { FftInputSignals.TorqueAdditionInput } },
            };

            // FftOutputSignals の制御条件
            FftOutputSignalConditions = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueCommand, FftInputSignals.TorqueCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueCommand, FftInputSignals.TorqueCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
            };

            // FftOutputSignals の制御条件(制限付き)
            FftOutputSignalConditionsLimited = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
            };

            // FftOutputSignals の制御条件(メーカーモード)
            FftOutputSignalMakerConditions = new Dictionary<Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals>, List<FftOutputSignals>>
            {
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop2Dof, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoopExtend, FftSelectTestSignals.VelocityAddition, FftInputSignals.VelocityAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.LoadVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommandMotor), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueCommand, FftInputSignals.TorqueCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.PositionLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.PositionCommand, FftInputSignals.PositionCommandFullClosed), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.FullClosedLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.VelocityCommand, FftInputSignals.VelocityCommandFullClosed), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueCommand, FftInputSignals.TorqueCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.TorqueCommand } },
                { Tuple.Create(FftControlMode.VelocityLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionFeedback), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueCommand, FftInputSignals.TorqueCommand), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity } },
                { Tuple.Create(FftControlMode.TorqueLoop, FftSelectTestSignals.TorqueAddition, FftInputSignals.TorqueAdditionInput), new List<FftOutputSignals> { FftOutputSignals.MotorVelocity, FftOutputSignals.PositionDeviation } },
            };
        }

        #endregion

        #region メソッド

        #region UpdateFftControlModes

        /// <summary>
        /// <see cref="FrequencyParameter.AdvancedInfo.ControlMode"/>のコンテンツを更新
        /// </summary>
        /// <param name="items"><see cref="FftControlMode"/>のコンレクション</param>
        /// <param name="parameterValues">Pr001、Pr022、Pr628のパラメータ</param>
        public static void UpdateFftControlModes(
            ObservableCollection<KeyValuePair<string, FftControlMode>> items, Tuple<long, long, long> parameterValues, bool isFftExtendLimited)
        {
            // The name buffer receives each display name from TryGetValue in the loop below. The
            // control-mode table is the limited one only when isFftExtendLimited is true and maker
            // mode is off. There is no maker-mode control-mode table, so maker mode uses the
            // normal list, the same as when no limit applies. Predicates are tried in list order
            // and the first that returns true supplies the modes. For example, values (0, 1, 5)
            // match the fourth normal entry and give PositionLoop2Dof, PositionLoop,
            // PositionLoopExtend, VelocityLoop and TorqueLoop, in that order.
            string name;
            // コンテンツ再作成
            items.Clear();
            // 制御条件を取得
            var controlModes = (isFftExtendLimited && !WelvarexManager.Instance.IsMakerMode
                ? FftControlModeConditionsLimited
                : FftControlModeConditions)
                .FirstOrDefault(c => c.Item1.Invoke(parameterValues.Item1, parameterValues.Item2, parameterValues.Item3))?.Item2;
            // controlModes is null when no predicate matches, because FirstOrDefault yields null
            // for the Tuple and the ?. operator passes that on. Within each table the predicates
            // exclude one another: Pr001 must be 0 or 6, Pr022 must be 0 or 1, and Pr628 is split
            // into 5 or 6 versus anything else. Any other Pr001 or Pr022 value matches nothing,
            // for example (1, 0, 0). The limited table holds only Pr001 == 0 rows, so (6, 0, 0)
            // matches nothing when the limit is on and maker mode is off.
            if (controlModes == null)
            {
                // Returning here leaves items empty, because it was cleared before the lookup, so
                // no modes from an earlier parameter set remain. IsFftControlModeContents counts
                // on this empty result to report that no control mode can be offered.
                return;
            }
            // 項目追加
            foreach (var item in controlModes)
            {
                // The enum value serves both as the lookup key into the display-name dictionary
                // and as the Value of the added pair; the pair's Key is the display text shown to
                // the user.
                var key = item;
                // Only modes with an entry in ControlModeDisplayNames are offered, and the items
                // keep the order written in the matched condition list. For example, in limited
                // mode with (0, 0, 3) the first limited entry matches and the list holds
                // TorqueLoop alone.
                if (!FrequencyParameter.ControlModeDisplayNames.TryGetValue(key, out name))
                {
                    // A mode without a display name is dropped with no error, so the list can be
                    // shorter than the matched entry, or even empty although a predicate matched.
                    continue;
                }
                // Each Add raises its own collection-changed notification after the reset raised
                // by Clear, so bound views see the list rebuilt one item at a time.
                items.Add(new KeyValuePair<string, FftControlMode>(name, key));
            }
        }

        #endregion

        #region UpdateSelectTestSignals

        /// <summary>
        /// <see cref="FrequencyParameter.AdvancedInfo.SelectTestSignal"/>のコンテンツを更新
        /// </summary>
        /// <param name="items"><see cref="FftSelectTestSignals"/>のコンレクション</param>
        /// <param name="fftControlMode"><see cref="FftControlMode"/>の条件</param>
        public static void UpdateSelectTestSignals(
            ObservableCollection<KeyValuePair<string, FftSelectTestSignals>> items, FftControlMode fftControlMode, bool isFftExtendLimited)
        {
            // The test-signal table is chosen in this order: maker mode first, whatever the limit
            // flag; then the limited table; otherwise the normal one. The tables differ widely.
            // PositionLoop gives VelocityCommand and TorqueCommand in the normal table, and
            // PositionCommand, VelocityCommand, TorqueCommand and TorqueAddition in the maker
            // table. It gives nothing when limited, because the limited table holds only
            // PositionLoop2Dof and TorqueLoop.
            string name;
            // コンテンツ再作成
            items.Clear();
            // 制御条件を取得
            var formatConditions = WelvarexManager.Instance.IsMakerMode
                ? FftSelectTestSignalMakerConditions
                : isFftExtendLimited
                ? FftSelectTestSignalConditionsLimited
                : FftSelectTestSignalConditions;

            // A control mode with no key in the chosen table leads to an empty list. With the
            // limited table this happens for every mode except PositionLoop2Dof and TorqueLoop,
            // which are the only two modes the limited control-mode list can offer. The maker
            // table has a key for every mode that the normal control-mode list can produce.
            if (!formatConditions.TryGetValue(fftControlMode, out var testSignals))
            {
                // items is already cleared here, so the caller sees no test signals rather than
                // ones left over from a previous control mode.
                return;
            }
            // 項目追加
            foreach (var item in testSignals)
            {
                // The enum value is used for the display-name lookup and becomes the pair's Value;
                // the display text becomes its Key.
                var key = item;
                // Values missing from SelectTestSignalDisplayNames are skipped; otherwise the
                // table order is kept. For example, normal TorqueLoop yields TorqueCommand then
                // TorqueAddition when both have names, and limited TorqueLoop yields
                // TorqueAddition alone.
                if (!FrequencyParameter.SelectTestSignalDisplayNames.TryGetValue(key, out name))
                {
                    // Skipping rather than stopping lets the remaining test signals of the entry
                    // still be listed.
                    continue;
                }
                // The pair's Key is the display text and its Value is the enum, in the same shape
                // as the other three lists this class fills.
                items.Add(new KeyValuePair<string, FftSelectTestSignals>(name, key));
            }
        }

        #endregion

        #region UpdateInputSignals

        /// <summary>
        /// <see cref="FrequencyParameter.AdvancedInfo.InputSignal"/>のコンテンツを更新
        /// </summary>
        /// <param name="items"><see cref="FftInputSignals"/>のコンレクション</param>
        /// <param name="selectParameters">対象項目の条件</param>
        public static void UpdateInputSignals(
            ObservableCollection<KeyValuePair<string, FftInputSignals>> items, Tuple<FftControlMode, FftSelectTestSignals> selectParameters, bool isFftExtendLimited)
        {
            // The same table order as for test signals applies: maker, then limited, then normal.
            // The key is a Tuple of control mode and test signal. Tuple compares its items by
            // value, so a tuple the caller builds anew still finds the entry. For example,
            // (PositionLoop, PositionCommand) gives PositionCommand and PositionCommandMotor in
            // the maker table but has no entry in the normal table.
            string name;
            // コンテンツ再作成
            items.Clear();
            // 制御条件を取得
            var formatConditions = WelvarexManager.Instance.IsMakerMode
                ? FftInputSignalMakerConditions
                : isFftExtendLimited
                ? FftInputSignalConditionsLimited
                : FftInputSignalConditions;

            // A pair absent from the chosen table leads to an empty list. In every table, each
            // TorqueAddition or VelocityAddition pair gives an Input and a Feedback variant. The
            // exception is (TorqueLoop, TorqueAddition), which gives TorqueAdditionInput alone in
            // all three tables.
            if (!formatConditions.TryGetValue(selectParameters, out var parameterList))
            {
                // Since items was cleared first, an unknown pair leaves no input signals in the
                // collection; the output list that depends on it is refreshed separately by
                // UpdateOutputSignals.
                return;
            }
            // 項目追加
            foreach (var item in parameterList)
            {
                // The enum value is used for the display-name lookup and becomes the pair's Value.
                var key = item;
                // Input signals without an entry in InputSignalDisplayNames are left out, and the
                // rest keep the table order. For example, (PositionLoop2Dof, VelocityAddition)
                // yields VelocityAdditionInput then VelocityAdditionFeedback when both are named.
                if (!FrequencyParameter.InputSignalDisplayNames.TryGetValue(key, out name))
                {
                    // A missing name drops only this value; later values of the same entry are
                    // still added.
                    continue;
                }
                // The display text becomes the Key and the enum the Value of each pair.
                items.Add(new KeyValuePair<string, FftInputSignals>(name, key));
            }
        }

        #endregion

        #region UpdateOutputSignals

        /// <summary>
        /// <see cref="FrequencyParameter.AdvancedInfo.OutputSignal"/>のコンテンツを更新
        /// </summary>
        /// <param name="items"><see cref="FftOutputSignals"/>のコンレクション</param>
        /// <param name="selectParameters">対象項目の条件</param>
        public static void UpdateOutputSignals(ObservableCollection<KeyValuePair<string, FftOutputSignals>> items,
            Tuple<FftControlMode, FftSelectTestSignals, FftInputSignals> selectParameters, bool isFftExtendLimited)
        {
            // The table order is the same as in the two methods above. The key here is a Tuple of
            // control mode, test signal and input signal, compared by value. For example,
            // (PositionLoop2Dof, TorqueAddition, TorqueAdditionInput) gives MotorVelocity,
            // TorqueCommand and PositionDeviation in the normal and maker tables, but
            // TorqueCommand alone in the limited table.
            string name;
            // コンテンツ再作成
            items.Clear();
            // 制御条件を取得
            var formatConditions = WelvarexManager.Instance.IsMakerMode
                ? FftOutputSignalMakerConditions
                : isFftExtendLimited
                ? FftOutputSignalConditionsLimited
                : FftOutputSignalConditions;

            // 周波数応答モニタの項目を追加
            if (FrequencyParameter.OutputSignalDisplayNames.TryGetValue(FftOutputSignals.FrqResMonitor, out name))
            {
                // FrqResMonitor is added before the table lookup and apart from it, so it heads
                // the list whenever it has a display name, even for a key the chosen table lacks.
                // The output list can therefore hold FrqResMonitor alone, for example for
                // (PositionLoop, VelocityCommand, VelocityCommand) with the normal table, which
                // has no such key.
                items.Add(new KeyValuePair<string, FftOutputSignals>(name, FftOutputSignals.FrqResMonitor));
            }
            // 制御条件を取得
            if (!formatConditions.TryGetValue(selectParameters, out var parameterList))
            {
                // Returning here keeps the monitor entry added above; only the table-driven output
                // signals are absent. Unlike the other three lists, this one is empty only when
                // FrqResMonitor has no display name and the lookup also fails.
                return;
            }
            // 項目追加
            foreach (var item in parameterList)
            {
                // The enum value is used for the display-name lookup and becomes the pair's Value.
                var key = item;
                // Table entries follow the monitor entry in table order. For example, with the
                // normal table, (FullClosedLoop2Dof, TorqueAddition, TorqueAdditionInput) gives
                // FrqResMonitor, MotorVelocity, LoadVelocity, TorqueCommand and PositionDeviation
                // when all five are named.
                if (!FrequencyParameter.OutputSignalDisplayNames.TryGetValue(key, out name))
                {
                    // A signal without a display name is left out without affecting the others in
                    // the entry.
                    continue;
                }
                // A signal that appeared as FrqResMonitor above is not expected again here, since
                // no table entry lists it, so the monitor appears at most once.
                items.Add(new KeyValuePair<string, FftOutputSignals>(name, key));
            }
        }

        #endregion

        #region IsFftControlModeContents

        /// <summary>
        /// 任意周波数軸特性測定のコンテンツの有無
        /// </summary>
        /// <param name="parameterValues">Pr001、Pr022、Pr628</param>
        /// <param name="isFftExtendLimited">拡張機能の制限有無</param>
        public static bool IsFftControlModeContents(Tuple<long, long, long> parameterValues, bool isFftExtendLimited)
        {
            // A throwaway collection is filled by the same routine the screen uses, so the answer
            // agrees with what the control-mode list would show: same predicates, same choice of
            // limited or normal table, and same display-name filter.
            var controlMode = new ObservableCollection<KeyValuePair<string, FftControlMode>>();
            // The result depends on WelvarexManager.Instance.IsMakerMode as well as the arguments,
            // because UpdateFftControlModes reads it; in maker mode the limit flag has no effect
            // on control modes.
            UpdateFftControlModes(controlMode, parameterValues, isFftExtendLimited);
            // Returns false when no predicate matches, for example (6, 0, 0) with the limit on and
            // maker mode off, or when none of the matched modes has a display name; it returns
            // true otherwise.
            return controlMode.Count > 0;
        }
        #endregion

        #endregion
    }
}
