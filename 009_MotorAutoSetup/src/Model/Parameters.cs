/*
 * Keeps a list of parameter configurations and finds entries by their Assort and No pair, using a
 * linear search that returns the first match or null. Parameters registered through
 * SetConvertibleParameter also get a ConvertibleParameter entry whose parts list holds alternate
 * names, units, step sizes and decimal places. When the parameter with Assort 9 and No 0 is added,
 * its ParameterValueChangeEventHandler is subscribed, so its display value picks which part every
 * convertible parameter shows. Setting values and display values are held apart:
 * CopySettingToDisplayValue copies settings across, and UnSentParametersCheck reports any pair
 * that still differs.
 */
using System.Collections.Generic;
using System.Linq;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// パラメータを保持するデータモデルクラス
    /// </summary>
    public class Parameters
    {
        /// <summary>
        /// パラメータ設定値チェック済み、一斉書込み成功済みでリセット、再起動が必要
        /// </summary>
        public bool ValidReboot { get; set; } = false;

        private List<ParametersConfig> parametersConfigList;
        /// <summary>
        /// Holds only the entries added by SetConvertibleParameter. Each entry is matched back to
        /// parametersConfigList by the same Assort and No pair.
        /// </summary>
        private List<ConvertibleParameter> convertibleParameterList = new List<ConvertibleParameter>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public Parameters()
        {
            parametersConfigList = new List<ParametersConfig>();
        }

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="paramList"></param>
        public Parameters(List<ParametersConfig> paramList)
        {
            // Stores the caller's list object itself, not a copy, so later additions here are also
            // seen by the caller.
            parametersConfigList = paramList;
        }

        /// <summary>
        /// Parameterを追加するメソッド
        /// </summary>
        /// <param name="parametersConfig"></param>
        public void SetParameters(ParametersConfig parametersConfig)
        {
            parametersConfigList.Add(parametersConfig);
            // Only the pair Assort 9, No 0 drives the display switch, because the handler reads
            // its DisplayValue as a motor type.
            if (parametersConfig.Assort == 9 && parametersConfig.No == 0)
            {
                // Removing before adding keeps one subscription even if the same object is passed
                // in again, so one change runs the switch only once.
                parametersConfig.ParameterValueChangeEventHandler -= ChangeShowTypeForConvertibleParameters;
                parametersConfig.ParameterValueChangeEventHandler += ChangeShowTypeForConvertibleParameters;
            }
        }

        /// <summary>
        /// Parameterを追加するメソッド
        /// </summary>
        /// <param name="param"></param>
        /// <param name="partsList"></param>
        /// <param name="type"></param>
        public void SetConvertibleParameter(ParametersConfig param, List<ConvertibleParameterParts> partsList, ConvertibleParameter.ConvertibleType type)
        {
            // Adds to the main list first, so the convertible entry, which copies Assort and No,
            // can later be matched back to this object.
            SetParameters(param);
            convertibleParameterList.Add(new ConvertibleParameter(param.Assort, param.No, partsList, type));
        }

        /// <summary>
        /// アサートとパラメータ番号を指定してパラメータを取得
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <returns></returns>
        public ParametersConfig GetParameter(int assortment, int no)
        {
            // If two entries share a pair, the one added first wins; an unknown pair gives null.
            return parametersConfigList.Where(p => p.Assort == assortment && p.No == no).FirstOrDefault();

        }

        /// <summary>
        /// 全パラメータ返却
        /// </summary>
        /// <returns></returns>
        public List<ParametersConfig> GetAllParameter()
        {
            // Returns the internal list itself, so changes made by the caller change this model
            // directly.
            return parametersConfigList;
        }

        /// <summary>
        /// 型変換可能なパラメータを取得
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <returns></returns>
        public ConvertibleParameter GetConvertibleParameter(int assortment, int no)
        {
            return convertibleParameterList.Where(p => p.Assort == assortment && p.No == no).FirstOrDefault();
        }

        /// <summary>
        /// 指定したアサートとパラメータ番号の表示用の値を変更
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        public void SetDisplayValue(int assortment, int no, long value)
        {
            ParametersConfig param = parametersConfigList.Where(p => p.Assort == assortment && p.No == no).FirstOrDefault();
            // An unknown pair is ignored silently, and no value is written.
            if (param != null)
            {
                param.DisplayValue = value;
            }
        }

        /// <summary>
        /// 指定したアサートとパラメータ番号の設定値を変更
        /// </summary>
        /// <param name="assortment"></param>
        /// <param name="no"></param>
        /// <param name="value"></param>
        public void SetValue(int assortment, int no, long value)
        {
            ParametersConfig param = parametersConfigList.Where(p => p.Assort == assortment && p.No == no).FirstOrDefault();
            // As in SetDisplayValue, an unknown pair leaves every parameter unchanged.
            if (param != null)
            {
                param.SettingValue = value;
            }
        }

        /// <summary>
        /// 型変換ができるパラメータの表示形式を変更する
        /// </summary>
        /// <param name="param"></param>
        public void ChangeShowTypeForConvertibleParameters(ParametersConfig param)
        {
            ConvertibleParameter.MotorType showType = 0;
            // 0 is mapped to Linear because the index below subtracts one, so 0 would otherwise
            // give index -1. Any other value is cast as is. For example, 2 selects PartsList[1].
            if (param.DisplayValue == 0)
            {
                showType = ConvertibleParameter.MotorType.Linear;
            }
            else
            {
                showType = (ConvertibleParameter.MotorType)param.DisplayValue;
            }

            ChangeShowTypeForConvertibleParameters(showType);
        }

        /// <summary>
        /// 型変換ができるパラメータの表示形式を変更する
        /// </summary>
        public void ChangeShowTypeForConvertibleParameters(ConvertibleParameter.MotorType showType)
        {
            foreach (ConvertibleParameter convertibleParam in convertibleParameterList)
            {
                // Convertible entries whose pair has no match in the main list are skipped.
                ParametersConfig param = parametersConfigList.Where(p => p.Assort == convertibleParam.Assort && p.No == convertibleParam.No).FirstOrDefault();
                if (param != null)
                {
                    // A motor type with value n selects PartsList[n - 1]. A parts list shorter
                    // than n throws ArgumentOutOfRangeException.
                    param.Name = convertibleParam.PartsList[(int)showType - 1].Name;
                    param.Unit = convertibleParam.PartsList[(int)showType - 1].Unit;
                    param.IncreaseValue = convertibleParam.PartsList[(int)showType - 1].IncreaseValue;
                    param.DecimalPlaces = convertibleParam.PartsList[(int)showType - 1].DecimalPlaces;
                }
            }
        }

        /// <summary>
        /// 設定値を表示方法が変更されている可能性がある表示用の値にコピーする.
        /// </summary>
        public void CopySettingToDisplayValue()
        {
            foreach (ParametersConfig param in parametersConfigList)
            {
                // Numeric input parameters receive the setting in NumericValue; all other input
                // types take it in DisplayValue.
                if (param.InputType == ParameterInputType.NumericInput)
                { 
                    param.NumericValue = param.SettingValue;;
                }
                else
                {
                    param.DisplayValue = param.SettingValue;
                }
            }
        }

        /// <summary>
        /// 一斉書き込みを行っていないパラメータが存在するか。
        /// １個でも書き込みをしてないパラメータがある場合、SettingValue=DisplayValueが成立しないため、trueを返す。
        /// </summary>
        /// <returns></returns>
        public bool UnSentParametersCheck()
        {
            // Returns true as soon as any single parameter differs. An empty list gives false.
            return parametersConfigList.Any(x => x.DisplayValue != x.SettingValue);
        }

        internal void UpdateParameterDecimalDisplay()
        {
            foreach (ParametersConfig param in parametersConfigList)
            {
                // Only numeric input parameters call UpdateDecimal; parameters of every other
                // input type are left as they are.
                if (param.InputType == ParameterInputType.NumericInput)
                {
                    param.UpdateDecimal();
                }
            }
        }
    }
}
