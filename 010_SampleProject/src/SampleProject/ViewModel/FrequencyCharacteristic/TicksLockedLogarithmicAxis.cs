/*
 * Replaces OxyPlot's computed ticks on a logarithmic axis with fixed ones: labelled major ticks at
 * each decade from 0.1 to 1000, and minor ticks at 2 through 9 times each decade from 0.1 up to
 * 1000, regardless of the axis range.
 */
using System.Collections.Generic;

using OxyPlot;
using OxyPlot.Axes;
 
namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class TicksLockedLogarithmicAxis : LogarithmicAxis
    {
        public override void GetTickValues(out IList<double> majorLabelValues, out IList<double> majorTickValues, out IList<double> minorTickValues)
        {
            var logarithmicPoints = new List<double> { 0.1, 1, 10, 100, 1000 };

            majorLabelValues = logarithmicPoints;
            // A separate copy so label and tick lists are distinct objects.
            majorTickValues = new List<double>(logarithmicPoints);
            minorTickValues = new List<double> {
                0.2,0.3,0.4,0.5,0.6,0.7,0.8,0.9,
                2,3,4,5,6,7,8,9,
                20,30,40,50,60,70,80,90,
                200,300,400,500,600,700,800,900,
                2000,3000,4000,5000,6000,7000,8000,9000,
            };
        }
    }
}
