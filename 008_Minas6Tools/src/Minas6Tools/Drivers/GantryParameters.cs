/*
 * Holds one gantry correction table as the amplifier stores it: start position, step, entry count
 * and correction values, plus enums that name an axis and a write target.
 */
using System.Collections.Generic;

namespace Minas6Tools.Drivers
{
    public class GantryParameters
    {
        /// <summary>
        /// Each alias shares the value of its upper-case name, so Axis1 == AXIS1 and the two cannot
        /// be separate cases in one switch.
        /// </summary>
        public enum AxisTypes
        {
            AXIS1,
            AXIS2,
            Axis1 = AXIS1,
            Axis2 = AXIS2,
        }
        public enum WriteTypes
        {
            RAM,
            EEPROM,
            Ram = RAM,
            Eep = EEPROM,
            Eeprom = EEPROM,
        }
        public GantryParameters()
        {
            // Starts empty rather than null, so a new object written to RAM sends 0 to all 250
            // slots.
            Values = new List<int>();
        }
        /// <summary>
        /// 開始位置を設定（補正開始位置）[cnt]
        /// </summary>
        public int StartPosition
        {
            get;
            set;
        }
        /// <summary>
        /// ステップを設定（１データ間隔）[0.1mm]
        /// </summary>
        public int Step
        {
            get;
            set;
        }
        /// <summary>
        /// カウント数を設定（補正カウント数）
        /// </summary>
        public int Count
        {
            get;
            set;
        }
        /// <summary>
        /// 調整値を設定 ex. [0.1㎛]の場合100で10㎛補正
        /// </summary>
        public List<int> Values
        {
            get;
            set;
        }

    }
}
