/*
 * Holds the drive recorder's start-up trigger settings: the base wave-graph trigger settings plus
 * two alarm-trigger slots and a simple/detailed mode switch. The constructors copy the scalar
 * trigger fields and rebuild each TriggerParameter from a source, so edits to a copy's trigger
 * slots do not reach back to the source through those objects. Both TriggerAlarms slots are always
 * filled. Only the drive recorder copy constructor carries over the alarm settings and mode flags;
 * the base-type constructor resets them. IsNeedToChangeTriggerConditions and IsTriggerAll read the
 * mode flags, trigger targets and alarm slots together.
 */
using SampleProject.Types.Enums;

namespace SampleProject.Model.DriveRecorder
{
    public class DriveRecorderWaveGraphicBootParameter : WaveGraphic.WaveGraphicBootParameter
    {
        /// <summary>
        /// Fixed at two slots, one per trigger (index 0 for trigger 1, index 1 for trigger 2); the
        /// properties below index both slots directly.
        /// </summary>
        public DriveRecorderWaveGraphicBootParameter.TriggerAlarm[] TriggerAlarms { get; set; } = new DriveRecorderWaveGraphicBootParameter.TriggerAlarm[2];

        public DriveRecorderWaveGraphicBootParameter() : base()
        {
            // Every trigger slot gets a fresh object so later reads of TriggerParameters[i] do not
            // meet null.
            for (int i = 0; i < TriggerParameters.Length; i++)
            {
                TriggerParameters[i] = new WaveGraphic.TriggerParameter();
            }
            TriggerAlarms[0] = new TriggerAlarm();
            TriggerAlarms[1] = new TriggerAlarm();
        }

        public DriveRecorderWaveGraphicBootParameter(WaveGraphic.WaveGraphicBootParameter src) : base(src)
        {
            Mode = src.Mode;
            SamplingCycle = src.SamplingCycle;
            TrgPosition = src.TrgPosition;
            TrgCombination = src.TrgCombination;

            // Each trigger slot is rebuilt as a new TriggerParameter rather than sharing the
            // source's object.
            for (int i = 0; i < src.TriggerParameters.Length; i++)
            {
                TriggerParameters[i] = new WaveGraphic.TriggerParameter
                {
                    Delay = src.TriggerParameters[i].Delay,
                    Filter = src.TriggerParameters[i].Filter,
                    TrgTarget = src.TriggerParameters[i].TrgTarget,
                    TrgSlope = src.TriggerParameters[i].TrgSlope,
                    TrgLevels = src.TriggerParameters[i].TrgLevels
                };
            }
            // A base wave-graph parameter has no alarm slots, so both start as empty, disabled
            // alarms.
            TriggerAlarms[0] = new TriggerAlarm();
            TriggerAlarms[1] = new TriggerAlarm();
        }

        public DriveRecorderWaveGraphicBootParameter(DriveRecorderWaveGraphicBootParameter src) : base(src)
        {
            Mode = src.Mode;
            SamplingCycle = src.SamplingCycle;
            TrgPosition = src.TrgPosition;
            TrgCombination = src.TrgCombination;

            for (int i = 0; i < src.TriggerParameters.Length; i++)
            {
                TriggerParameters[i] = new WaveGraphic.TriggerParameter
                {
                    Delay = src.TriggerParameters[i].Delay,
                    Filter = src.TriggerParameters[i].Filter,
                    TrgTarget = src.TriggerParameters[i].TrgTarget,
                    TrgSlope = src.TriggerParameters[i].TrgSlope,
                    TrgLevels = src.TriggerParameters[i].TrgLevels
                };
            }
            TriggerAlarms[0] = new TriggerAlarm();
            TriggerAlarms[1] = new TriggerAlarm();

            if (src != null)
            {
                IsSimple = src.IsSimple;
                IsTargetAllAlarm = src.IsTargetAllAlarm;
                // Each alarm is rebuilt through TriggerAlarm's copy constructor, so the copy's
                // slots are separate objects from the source's.
                TriggerAlarms[0] = new TriggerAlarm(src.TriggerAlarms[0]);
                TriggerAlarms[1] = new TriggerAlarm(src.TriggerAlarms[1]);
            }
        }

        public bool IsSimple { get; set; }
        public bool IsTargetAllAlarm { get; set; }

        /// <summary>
        /// True only in detailed mode (IsSimple false) with the A-and-B combination, when a trigger
        /// aimed at target 0x81 has its matching alarm enabled with a non-zero code. Example:
        /// IsSimple false, A_TRIGGER_AND_B_TRIGGER, TriggerParameters[1].TrgTarget 0x81,
        /// TriggerAlarms[1] enabled with AlarmMain 5 gives true.
        /// </summary>
        public bool IsNeedToChangeTriggerConditions
        {
            get
            {
                if (IsSimple)
                {
                    return false;
                }

                if (TrgCombination != TriggerCombination.A_TRIGGER_AND_B_TRIGGER)
                {
                    return false;
                }

                if (TriggerParameters[0].TrgTarget == 0x81 && TriggerAlarms[0].IsEnable && !TriggerAlarms[0].IsAlarmCodeNone)
                {
                    return true;
                }
                if (TriggerParameters[1].TrgTarget == 0x81 && TriggerAlarms[1].IsEnable && !TriggerAlarms[1].IsAlarmCodeNone)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Only meaningful in simple mode. There it is true when all alarms are targeted, or when
        /// neither alarm slot is enabled; enabling either slot without IsTargetAllAlarm makes it
        /// false.
        /// </summary>
        public bool IsTriggerAll
        {
            get
            {
                if (!IsSimple)
                {
                    return false;
                }

                if (IsTargetAllAlarm)
                {
                    return true;
                }

                if (TriggerAlarms[0].IsEnable)
                {
                    return false;
                }
                if (TriggerAlarms[1].IsEnable)
                {
                    return false;
                }
                
                return true;
            }
        }
        

        public class TriggerAlarm
        {

            public TriggerAlarm() { }

            public TriggerAlarm(TriggerAlarm src)
            {
                IsEnable = src.IsEnable;
                AlarmMain = src.AlarmMain;
                AlarmSub = src.AlarmSub;
                AlarmFactor = src.AlarmFactor;
            }

            public bool IsEnable { get; set; }

            public ushort AlarmMain { get; set; }
            public ushort AlarmSub { get; set; }
            public ushort AlarmFactor { get; set; }

            /// <summary>
            /// A code counts as none only when main, sub and factor are all zero; one non-zero part
            /// makes it a real code.
            /// </summary>
            public bool IsAlarmCodeNone
            {
                get
                {
                    return AlarmMain == 0 && AlarmSub == 0 && AlarmFactor == 0;
                }
            }
        }
        
    }
}
