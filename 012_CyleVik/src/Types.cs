/*
 * Groups the enums used by the event code: EventName keys the dictionaries carried by
 * MockEventArg, and the byte-based enums give codes for online, USB BP and servo states.
 */
namespace CyleVik
{
    /// <summary>
    /// TYPES定義クラス
    /// </summary>
    public class Types
    {
        /// <summary>
        /// EventName定義
        /// </summary>
        public enum EventName
        {
            /// <summary>
            /// Members take implicit values from 0 in declaration order, so inserting one shifts
            /// every later value.
            /// </summary>
            ADD_DEVICE,
            REMOVE_DEVICE,
            UPDATE_ONLINESTATUS,
            ADD_ALARM,
            ADD_ALARM_SIMULTANEOUS,
            ADD_WARNING,
            ADD_WARNING_SIMULTANEOUS,
            CHANGE_IO_STATE,
            SET_WAVE_GRAPH_DATA,
            SET_FFT_DATA,
            SET_MONITOR_DATA,
            SERVO_AMP_STATE,
            USB_BP_STATE,
            CHANGE_ETHER_CAT_STATE,
            CHANGE_BLOCK_MOTION_NO,
            SERVO_ONOFF_STATE,
            A7_FFT_STATE_AND_PROGRESS,
            A7_TUNING_STATE,
            CHANGE_DETERIORATION_DIAGNOSIS_RESULT,
            PANATERM_STARTED
        }

        /// <summary>
        /// オンライン状態
        /// </summary>
        public enum OnlineState : byte
        {
            Online = 0x00,	// オンライン
            Offline = 0x01	// オフライン
        }

        /// <summary>
        /// USBBP状態
        /// </summary>
        public enum UsbBPState : byte
        {
            Off = 0x00,	// Off
            On = 0x01,	// On
        }

        /// <summary>
        /// サーボON/OFF状態
        /// </summary>
        public enum ServoState : byte
        {
            /// <summary>
            /// Off takes the implicit value 0, pairing with On = 1.
            /// </summary>
            Off,
            On = 1
        }
    }
}
