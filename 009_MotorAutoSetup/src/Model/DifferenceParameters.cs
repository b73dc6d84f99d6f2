/*
 * Collects the parameters that differ, for writing to the servo amplifier held by the shared
 * manager. UpdateWriteDifferenceParameterList compares each parameter's display value with its
 * setting value and replaces the write list. UpdateEepDifferenceParameterList passes this object
 * to the amplifier's GetDifferenceParameters and returns its result. SetParameters appends to the
 * EEPROM list.
 */
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    public class DifferenceParameters
    {
        /// <summary>
        /// 再起動フラグ
        /// </summary>
        public bool RebootFlag { get; set; }

        /// <summary>
        /// 書き込みパラメータ差分リスト
        /// </summary>
        public List<DifferenceParameter> WriteDifferenceParameterList { get; set; } = new List<DifferenceParameter>();

        /// <summary>
        /// EEPROM差分パラメータリスト
        /// </summary>
        public List<DifferenceParameter> EepDifferenceParameterList { get; set; } = new List<DifferenceParameter>();

        /// <summary>
        /// 現在と表示値の差分を取りリストを作成する
        /// </summary>
        public bool UpdateWriteDifferenceParameterList()
        {
            var DifferenceParameterList = new List<DifferenceParameter>();

            foreach (var parametersConfig in MotorAutoSetupManager.Instance.ServoAmp.Parameters.GetAllParameter())
            {
                // Only parameters whose displayed value no longer equals the setting value are
                // kept.
                if (parametersConfig.DisplayValue != parametersConfig.SettingValue)
                {
                    DifferenceParameterList.Add(new DifferenceParameter(parametersConfig));
                }
            }
            // The list is replaced rather than appended to, so entries from an earlier call are
            // dropped even when the new list is empty.
            WriteDifferenceParameterList = DifferenceParameterList;

            if (DifferenceParameterList.Count == 0)
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// サーボアンプのパラメータを読み込んで差分を取りリストを作成する
        /// </summary>
        public bool UpdateEepDifferenceParameterList()
        {
            return MotorAutoSetupManager.Instance.ServoAmp.GetDifferenceParameters(this);
        }

        /// <summary>
        /// サーボアンプへ書き込む用のパラメータを作成する
        /// </summary>
        public void SetParameters(ParametersConfig parametersConfig)
        {
            // Entries are appended without a duplicate check, so two calls for the same parameter
            // add two entries; nothing in this class clears the EEPROM list.
            var parameter = new DifferenceParameter(parametersConfig);

            this.EepDifferenceParameterList.Add(parameter);
        }
    }
}
