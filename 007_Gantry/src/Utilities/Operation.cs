/*
 * Reads every compared parameter and object from each axis in parallel, then checks whether the
 * first two axes hold equal values. Each axis task stores its readings in the slot at its own
 * index inside the shared `GantryManager` collections. All tasks share one
 * `CancellationTokenSource`, so the first read that fails stops the remaining ones. When no values
 * differ, the result is `Continuation`. When values differ, a difference list dialog decides
 * between `Exchange` and `Failure`. A splash dialog stays open while the reads run.
 */
using SolveRex.Dialogs;
using Minas6Tools.Drivers;
using Gantry.Model;
using Gantry.Properties;
using Gantry.View.Dialogs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;

namespace Gantry.Utilities
{
    public static class Operation
    {
        public static async Task<(DifferenceInObjectsAndParametersResult, String)> TakeDifferenceInObjectsAndParametersAsync(IEnumerable<IComm> axes, Window owner)
        {
            var splash = new SplashDialog(owner);
            splash.Show(Resources.MsgInProgress);
            try
            {
                using (var tokenSource = new CancellationTokenSource())
                {
                    // `Task.WhenAll` returns the results in the same order as `axes`. Each task
                    // writes only its own `Values[axisIndex]` slot.
                    var values = await Task.WhenAll(axes.Select((x, i) => ReadObjectsAndParametersAsync(x, i, tokenSource)));
                    // Only a failed read requests cancellation, so this branch means some axis
                    // could not be read.
                    if (tokenSource.IsCancellationRequested)
                    {
                        // A false first result means the first axis failed. Otherwise the failure
                        // is reported against the second axis.
                        return (DifferenceInObjectsAndParametersResult.Failure, (values[0] ? Resources.Axis2 : Resources.Axis1));
                    }
                }

                // 差分が無いかチェックし、無ければ次処理に移る
                if (GantryManager.Instance.Objects.ObjectsDic.Where(x => x.Value.Config.ShouldCompare).All(x => x.Value.Values[0] == x.Value.Values[1]))
                {
                    // This compares only slots 0 and 1, so any axes beyond the second are not
                    // compared.
                    if (GantryManager.Instance.ParametersConfigs.All(x => x.Values[0] == x.Values[1]))
                    {
                        return (DifferenceInObjectsAndParametersResult.Continuation, null);
                    }
                }
            }
            finally
            {
                // The splash is closed here, on the normal path and on exceptions, before any
                // further dialog opens.
                splash.Close(0);
            }

            // `ShowDialog` returns a nullable bool. Only true maps to `Exchange`; false or null
            // gives `Failure`.
            var result = new DifferenceListDialog().ShowDialog();
            return ((result == true) ? DifferenceInObjectsAndParametersResult.Exchange : DifferenceInObjectsAndParametersResult.Failure, null);
        }

        /// <summary>
        /// Runs on the thread pool. It returns false only when this axis's own read failed, and
        /// true when it finished or stopped because another axis cancelled.
        /// </summary>
        private static Task<bool> ReadObjectsAndParametersAsync(IComm axis, int axisIndex, CancellationTokenSource tokenSource)
        {
            return Task.Run(() =>
            {
                foreach (var x in GantryManager.Instance.ParametersConfigs)
                {
                    if (tokenSource.IsCancellationRequested)
                    {
                        return true;
                    }

                    if (!axis.GetParameter(x.Assort, x.No, out var value))
                    {
                        tokenSource.Cancel();
                        return false;
                    }
                    x.Values[axisIndex] = value;
                }

                foreach (var x in GantryManager.Instance.ObjectsConfigs.Where(x => x.ShouldCompare))
                {
                    if (tokenSource.IsCancellationRequested)
                    {
                        return true;
                    }

                    if (!axis.GetParameter(x.Assort, x.No, out var value))
                    {
                        tokenSource.Cancel();
                        return false;
                    }
                    // The dictionary key combines the main and sub numbers. For example, main 16
                    // and sub 2 give 16 * 256 + 2 = 4098.
                    GantryManager.Instance.Objects.ObjectsDic[(x.ObjectMainNo * 256) + x.ObjectSubNo].Values[axisIndex] = value;
                }

                return true;
            });
        }
    }
}
