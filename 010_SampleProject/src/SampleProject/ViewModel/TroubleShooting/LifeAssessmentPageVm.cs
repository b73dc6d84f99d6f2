/*
 * Builds the life-assessment rows for one tab of the troubleshooting dialog, reading everything
 * through the parent TroubleShootingDialogVm. Outside offline mode, Shown copies the rows the
 * dialog has already gathered. In offline mode it derives ten numbers from stored parameters and
 * asks the amplifier to turn them into rows. The dialog calls Shown when it opens and on every
 * polling tick, and each call replaces the collection and raises the change notification itself.
 */
#region Using Directives

using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.TroubleShooting;
using SampleProject.ViewModel.Pages;
using SampleProject.Types.Enums;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

#endregion

namespace SampleProject.ViewModel.TroubleShooting
{
    public class LifeAssessmentPageVm : PageVmBase
    {
        #region Fields

        private TroubleShootingDialogVm parentVm;

        #endregion

        #region Properties

        public ObservableCollection<LifeAssessmentInfo> LifeAssessmentInfos { set; get; }

        #endregion

        #region Constructors

        public LifeAssessmentPageVm(TroubleShootingDialogVm dialogVm)
        {
            parentVm = dialogVm;

            this.OnPropertyChanged(() => this.LifeAssessmentInfos);
        }

        #endregion

        #region Public Method

        public override void Shown()
        {
            var ampInfo = parentVm.CurrentAmp;

            // Branches on offline mode, not on IsOnline: a disconnected amplifier that is not in
            // offline mode still takes this branch, where the dialog's polling handler has already
            // filled the list with rows whose StringValue is "-".
            if (!ampInfo.IsOfflineMode)
            {
                // Expects the dialog's LifeAssessmentInfo list to be set, since the
                // ObservableCollection constructor throws on null.
                LifeAssessmentInfos = new ObservableCollection<LifeAssessmentInfo>(parentVm.TroubleShootingInfo.LifeAssessmentInfo);
            }
            else
            {
                // Ten slots, all zero to start, so any parameter that is missing leaves its slot
                // at 0.
                double[] datas = Enumerable.Repeat(0.0, 10).ToArray();
                // Parameters are matched by their (Assrotment, No) pair; FirstOrDefault yields
                // null when none matches, and the ?? 0 below turns that into 0.
                var MechanicalMonitorIndex1 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 0)?.FirstOrDefault();
                var MechanicalMonitorIndex2 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 1)?.FirstOrDefault();

                // Slot 0 is the sum of two parameters; for example values 120 and 30 give 150, and
                // a missing parameter simply contributes 0.
                datas[0] = (MechanicalMonitorIndex1?.Value ?? 0) + (MechanicalMonitorIndex2?.Value ?? 0);

                var MechanicalMonitorFlag1 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 8)?.FirstOrDefault();

                datas[1] = MechanicalMonitorFlag1?.Value ?? 0;

                var BlackBoxMonitor1 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 5)?.FirstOrDefault();

                datas[2] = BlackBoxMonitor1?.Value ?? 0;

                var BlackBoxMonitor2 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 6)?.FirstOrDefault();

                datas[3] = BlackBoxMonitor2?.Value ?? 0;

                var BlackBoxMonitorFlag1 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 7)?.FirstOrDefault();

                datas[4] = BlackBoxMonitorFlag1?.Value ?? 0;

                var LowVoltageMonitorIndex1 = ampInfo.Parameters.Where(x => x.Assrotment == 18 && x.No == 22)?.FirstOrDefault();
                var LowVoltageMonitor1 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 38)?.FirstOrDefault();

                long lowVoltageMonitorIndexVal = (LowVoltageMonitorIndex1 == null) ? 0 : LowVoltageMonitorIndex1.Value;

                long lowVoltageMonitorVal = (LowVoltageMonitor1 == null) ? 0 : LowVoltageMonitor1.Value;

                // A zero index would make the division below divide by zero, so slot 5 is then
                // left at 0.
                if (lowVoltageMonitorIndexVal != 0)
                {
                    // Caps the result at 1000, which is what the division gives exactly at the
                    // threshold: index * 10000 / (index * 10) = 1000.
                    if (lowVoltageMonitorVal >= lowVoltageMonitorIndexVal * 10000)
                    {
                        datas[5] = 1000;
                    }
                    else
                    {
                        // Multiplying by 10.0 forces floating-point division; for example index 5
                        // and monitor 300 give 300 / 50.0 = 6.
                        datas[5] = lowVoltageMonitorVal / (lowVoltageMonitorIndexVal * 10.0);
                    }
                }
                else
                {
                    datas[5] = 0;
                }

                var LowVoltageFlag1 = ampInfo.Parameters.Where(x => x.Assrotment == 18 && x.No == 25)?.FirstOrDefault();
                var LowVoltageFlag2 = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 39)?.FirstOrDefault();

                long lowVoltageFlag1Val = (LowVoltageFlag1 == null) ? 0 : LowVoltageFlag1.Value;

                long lowVoltageFlag2Val = (LowVoltageFlag2 == null) ? 0 : LowVoltageFlag2.Value;

                // Same zero guard, cap and ratio as slot 5, applied to a different pair of
                // parameters.
                if (lowVoltageFlag1Val != 0)
                {
                    if (lowVoltageFlag2Val >= lowVoltageFlag1Val * 10000)
                    {
                        datas[6] = 1000;
                    }
                    else
                    {
                        datas[6] = lowVoltageFlag2Val / (lowVoltageFlag1Val * 10.0);
                    }
                }
                else
                {
                    datas[6] = 0;
                }

                var OHnwarning = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 4)?.FirstOrDefault();

                datas[7] = OHnwarning?.Value ?? 0;

                var FanLifetimeMin = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 9)?.FirstOrDefault();

                datas[8] = FanLifetimeMin?.Value ?? 0;

                var TimeCapacitor = ampInfo.Parameters.Where(x => x.Assrotment == 20 && x.No == 51)?.FirstOrDefault();

                datas[9] = TimeCapacitor?.Value ?? 0;

                List<LifeAssessmentInfo> lifeAssessmentInfos;

                // The lookup receives the values in slot order, so moving an assignment above
                // changes its input. On failure the method returns before notifying, so the
                // previous collection stays on screen.
                if (!ampInfo.GetLifeAssessmentInfoFromDB(datas.ToList(), out lifeAssessmentInfos))
                {
                    return;
                }

                LifeAssessmentInfos = new ObservableCollection<LifeAssessmentInfo>(lifeAssessmentInfos);
            }

            this.OnPropertyChanged(() => this.LifeAssessmentInfos);
        }

        /// <summary>
        /// Returns false unconditionally and does no cleanup of its own.
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            return false;
        }

        #endregion
    }
}
