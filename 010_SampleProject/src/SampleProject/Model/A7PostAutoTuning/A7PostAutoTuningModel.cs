/*
 * Provides static helpers for the gain-tuning tab. GetControlMode reads two bit flags from one
 * setting parameter on the amp's first child and maps them to a control mode. GetAutoTuningModeStr
 * turns that mode into a row index of a mode-name table and builds one numbered combo box item per
 * column. GetFbGainParameter picks one of two display parameters from a bit field of a third
 * parameter. IsDampingFilterAuto is process-wide static state that starts as true and is shared by
 * every caller.
 */
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Utility;
using System.Collections.ObjectModel;
using System.Linq;

namespace SampleProject.Model.A7PostAutoTuning
{
    /// <summary>
    /// 安定化設定のTab用データソースモデルクラス
    /// </summary>
    public class A7PostAutoTuningModel
    {
        /// <summary>
        /// DampingRatio 1.00
        /// </summary>
        public const string DampingRatio100 = "1.00";

        /// <summary>
        /// DampingRatio 0.86
        /// </summary>
        public const string DampingRatio86 = "0.86";

        /// <summary>
        /// DampingRatio 0.71
        /// </summary>
        public const string DampingRatio71 = "0.71";

        /// <summary>
        /// DampingRatio 0.50
        /// </summary>
        public const string DampingRatio50 = "0.50";

        /// <summary>
        /// DampingRatio 0.35
        /// </summary>
        public const string DampingRatio35 = "0.35";

        /// <summary>
        /// ゲイン調整モード名
        /// </summary>
        private static readonly string[,] AutoTurningModeNameListA7 =
        {
            {
                Properties.Resources.MsgInvalid, Properties.Resources.Standard, Properties.Resources.Positioning,
                Properties.Resources.VerticalAxis, Properties.Resources.FrictionCompensating,
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.Customize,
                $"{Properties.Resources.Customize}2" //  7:カスタマイズ２	
            },
            {
                Properties.Resources.MsgInvalid, Properties.Resources.StandardResponse,
                $"{Properties.Resources.HighResponsiveness}1", $"{Properties.Resources.HighResponsiveness}2",
                $"{Properties.Resources.HighResponsiveness}3",
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.MsgInvalid,
                $"{Properties.Resources.Customize}2" // 7:Customize2
            },
            {
                Properties.Resources.MsgInvalid, Properties.Resources.Synchronization,
                Properties.Resources.SynchronousFrictionCompensation, Properties.Resources.StiffnessSetup,
                Properties.Resources.LoadCharacteristicsUpdate,
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.LoadFluctuationSupport,
                Properties.Resources.MsgInvalid
            }
        };

        /// <summary>
        /// ゲイン調整モード名
        /// </summary>
        private static readonly string[,] AutoTurningModeNameListA6 =
        {
            {
                Properties.Resources.MsgInvalid, Properties.Resources.Standard, Properties.Resources.Positioning,
                Properties.Resources.VerticalAxis, Properties.Resources.FrictionCompensating,
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.Customize
            },
            {
                Properties.Resources.MsgInvalid, Properties.Resources.StandardResponse,
                $"{Properties.Resources.HighResponsiveness}1", $"{Properties.Resources.HighResponsiveness}2",
                $"{Properties.Resources.HighResponsiveness}3",
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.FitGain
            },
            {
                Properties.Resources.MsgInvalid, Properties.Resources.Synchronization,
                Properties.Resources.SynchronousFrictionCompensation, Properties.Resources.StiffnessSetup,
                Properties.Resources.LoadCharacteristicsUpdate,
                Properties.Resources.LoadCharacteristicsMeasurement, Properties.Resources.LoadFluctuationSupport
            }
        };

        /// <summary>
        /// 制御ゲイン調整使用時の2次元制御モード取得用
        /// </summary>
        public static A7PostAutoTuningControlMode GetControlMode(ServoAmp amp)
        {
            // Looks up the setting parameter with Assrotment 6 and No 47 on Childs[0]. It must
            // exist there, because FirstOrDefault yields null when it is absent and the next line
            // reads its Value.
            var prm47 = amp.Childs[0].SettingParameters.Where(x => x.Assrotment == 6 && x.No == 47).FirstOrDefault();

            // Bit 0x0001 selects two-degree-of-freedom control and bit 0x0008 selects the
            // synchronous variant, for example Value 0x0009 sets both.
            bool is2DOF = ((prm47.Value & 0x0001) > 0);
            bool isSync = ((prm47.Value & 0x0008) > 0);

            // The sync bit is only consulted when the 2DOF bit is set, so Value 0x0008 still
            // yields Standard.
            if (is2DOF == false)
            {
                return A7PostAutoTuningControlMode.Standard;
            }
            else
            {
                if (isSync == false)
                {
                    return A7PostAutoTuningControlMode.TwoDOF;
                }
                else
                {
                    return A7PostAutoTuningControlMode.TwoDOFSync;
                }
            }
        }

        /// <summary>
        /// ゲイン調整モードの文字列取得
        /// </summary>
        public static ObservableCollection<CommonComboxItem> GetAutoTuningModeStr(ServoAmp amp)
        {
            // The mode's integer value is used directly as the table row below, so the rows of
            // both name tables must line up with the enum's values.
            var mode = GetControlMode(amp);

            var retVal = new ObservableCollection<CommonComboxItem>();
            // The A6 table has 7 columns and the A7 table has 8, so an A6 amp gets items 0 to 6
            // and any other amp gets items 0 to 7.
            var nameList = (amp.IsA6) ? AutoTurningModeNameListA6 : AutoTurningModeNameListA7;
            for (int i = 0; i < nameList.GetLength(1); i++)
            {
                // The item's Value is the column index and its Label prefixes that index, for
                // example "1:" followed by the row's name in column 1.
                retVal.Add(new CommonComboxItem() { Value = i, Label = string.Format("{0}:{1}", i, nameList[(int)mode, i]) });
            }

            return retVal;
        }

        /// <summary>
        /// GetFbGainParameter
        /// </summary>
        public static Parameter GetFbGainParameter(ServoAmp amp)
        {
            // Parameter Assrotment 0x02, No 0x2d must exist on Childs[0].DisplayParameters, or the
            // Value read on the next line fails on null.
            var paramPowerDissipationSelection =
                amp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0x02 && x.No == 0x2d).FirstOrDefault();
            // The value is passed to BitValueUtility.GetBitRangeValue with the arguments 4 and 2,
            // and the extracted field drives the choice below.
            int powerDissipationSelection =
                (int)BitValueUtility.GetBitRangeValue((int)paramPowerDissipationSelection.Value, 4, 2);

            //A6以外で回生回路消費選択が1より大きい場合
            if (amp.IsA6 == false && powerDissipationSelection > 1)
            {
                // Only a non-A6 amp with a field value above 1 (for example 2) uses parameter
                // 0x00/0x1b. FirstOrDefault returns null if that parameter is missing.
                return amp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0x00 && x.No == 0x1b)
                    .FirstOrDefault();
            }
            else
            {
                // Every A6 amp, and any other amp whose field is 0 or 1, uses parameter 0x00/0x03.
                return amp.Childs[0].DisplayParameters.Where(x => x.Assrotment == 0x00 && x.No == 0x03)
                    .FirstOrDefault();
            }
        }

        /// <summary>
        /// ダンピングフィルタを自動で決めるかどうか
        /// </summary>
        public static bool IsDampingFilterAuto { get; set; } = true;
    }
}
