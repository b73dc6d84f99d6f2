/*
 * Watches a servo amplifier's communication state. It turns a cycle setting code into a cycle
 * length and flags a measured cycle that strays from that length. It also sets or clears a monitor
 * bit in one amplifier parameter, reads a state value by command, and tells whether an amplifier's
 * first alarm is one of a fixed set of communication error codes. The amplifier given to the
 * constructor is used for the parameter and command calls, while the error check uses the
 * amplifier passed to it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Device;

namespace SampleProject.Model.CommunicationSetting
{
    public class RtexStateMonitor
    {
        private ServoAmp targetAmp;

        private class RtexErrorCode
        {
            public int MainCode { get; set; }
            public int SubCode { get; set; }
        }

        /// <summary>
        /// Holds fixed pairs of main and sub alarm codes, filled in by the constructor.
        /// HasRtexError matches the current alarm against this list.
        /// </summary>
        private readonly List<RtexErrorCode> errors = new List<RtexErrorCode>();

        public RtexStateMonitor(ServoAmp amp)
        {
            targetAmp = amp;

            errors.Add(new RtexErrorCode() { MainCode = 80, SubCode = 3 });
            errors.Add(new RtexErrorCode() { MainCode = 82, SubCode = 0 });
            errors.Add(new RtexErrorCode() { MainCode = 83, SubCode = 0 });
            errors.Add(new RtexErrorCode() { MainCode = 83, SubCode = 1 });
            errors.Add(new RtexErrorCode() { MainCode = 84, SubCode = 0 });
            errors.Add(new RtexErrorCode() { MainCode = 84, SubCode = 3 });
            errors.Add(new RtexErrorCode() { MainCode = 84, SubCode = 5 });
            errors.Add(new RtexErrorCode() { MainCode = 86, SubCode = 0 });
            errors.Add(new RtexErrorCode() { MainCode = 86, SubCode = 1 });
            errors.Add(new RtexErrorCode() { MainCode = 86, SubCode = 2 });
            errors.Add(new RtexErrorCode() { MainCode = 90, SubCode = 2 });
            errors.Add(new RtexErrorCode() { MainCode = 91, SubCode = 1 });
            errors.Add(new RtexErrorCode() { MainCode = 98, SubCode = 1 });
            errors.Add(new RtexErrorCode() { MainCode = 98, SubCode = 2 });
            errors.Add(new RtexErrorCode() { MainCode = 98, SubCode = 3 });
            errors.Add(new RtexErrorCode() { MainCode = 96, SubCode = 4 });
            errors.Add(new RtexErrorCode() { MainCode = 96, SubCode = 6 });
        }

        /// <summary>
        /// For code -1, an allowed extended value is divided by 1000, so 62500 gives 62.5, and any
        /// other extended value gives -1. Code 3 gives 500, code 6 gives 1000, and any other code
        /// gives -1.
        /// </summary>
        public static double CalcCycleConfig(long cycle, long cycleExt)
        {
            if (cycle == (long)RtexCycle.CycleSetting.UseRtexExpantionConfig)
            {
                if (RtexCycle.IsEnableCycleExt(cycleExt))
                {
                    return (double)cycleExt /  1000;
                }
                else
                {
                    return -1;
                }
            }
            else if (cycle == (long)RtexCycle.CycleSetting.Use500us)
            {
                return 500;
            }
            else if (cycle == (long)RtexCycle.CycleSetting.Use1000us)
            {
                return 1000;
            }
            else
            {
                return -1;
            }
        }

        /// <summary>
        /// The allowed deviation is 0.05% of the configured cycle, so 500 allows 0.25 and an
        /// average of 500.3 is an error. A deviation exactly equal to the allowance passes. When
        /// max/min checking is on, the max and min must also fall within it. A config of -1 makes
        /// the allowance negative, so the result is then always true.
        /// </summary>
        public bool HasErrorCycleMonitor(double cycleConfig, double averageCycle, double maxCycle,
            double minCycle, bool isEnableMeasureConditionsMaxMin)
        {
            var result = false;
            var allowable = cycleConfig * 0.0005;

            var averageDif = Math.Abs(cycleConfig - averageCycle);

            if (isEnableMeasureConditionsMaxMin)
            {
                var minDif = Math.Abs(cycleConfig - minCycle);
                var maxDif = Math.Abs(cycleConfig - maxCycle);
                if (allowable < averageDif || allowable < maxDif || allowable < minDif)
                {
                    result = true;
                }
            }
            else
            {
                if (allowable < averageDif)
                {
                    result = true;
                }
            }

            return result;
        }
        
        /// <summary>
        /// Because this is async void, callers cannot await it, and exceptions thrown in the task
        /// do not reach them. It reads parameter (7, 99) on a worker thread and sets or clears bit
        /// 12 (4096) while keeping the other bits. If the read fails, nothing is written.
        /// </summary>
        public async void SetRtexMonitor(bool isEnable)
        {
            await Task.Run(() =>
            {
                if (targetAmp.ReadParameter(7, 99, out long oldData))
                {
                    var data = isEnable ? oldData | 4096 : oldData & ~(long)4096;
                    targetAmp.WriteParameterToRAM(7, 99, data);
                }
            });
        }

        /// <summary>
        /// A failed send returns 0, which cannot be told apart from a real state value of 0.
        /// </summary>
        public int GetRtexStateValue(FuncNoClassification funcNoClassification)
        {
            var ctrl = new ComRTEXState(funcNoClassification);
            if (targetAmp.Comm.SendCommand(ctrl) == false)
            {
                return 0;
            }

            return ctrl.ResultValue;
        }

        /// <summary>
        /// Returns false when the amplifier has no alarm. Otherwise only the first entry in its
        /// alarm list is checked, and both its main and sub code must match one pair in the list.
        /// </summary>
        public bool HasRtexError(ServoAmp amp)
        {
            if (!amp.HasAlarm())
            {
                return false;
            }

            var currentError = new RtexErrorCode() { MainCode = amp.AlarmAndWarnings.AlarmList[0].AlarmNoMain, SubCode = amp.AlarmAndWarnings.AlarmList[0].AlarmNoSub };
            return errors.Any(e => currentError.MainCode == e.MainCode && currentError.SubCode == e.SubCode);
        }
    }
}
