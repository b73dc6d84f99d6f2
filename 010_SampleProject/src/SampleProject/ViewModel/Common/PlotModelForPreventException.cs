/*
 * Re-implementing IPlotModel lets this explicit AttachPlotView replace PlotModel's own for calls
 * made through the interface.
 */
using System;
using System.Reflection;
using OxyPlot;

namespace SampleProject.ViewModel.Common
{
    /// <summary>
    /// 別のPlotViewに付け替えても例外にならないPlotModel
    /// (ページを開き直すとViewが作り直され、同じモデルが新しいViewに渡されるため)
    /// </summary>
    public class PlotModelForPreventException : PlotModel, IPlotModel
    {
        private static readonly FieldInfo PlotViewReferenceField =
            typeof(PlotModel).GetField("plotViewReference", BindingFlags.Instance | BindingFlags.NonPublic);

        /// <summary>
        /// Viewを付け替える。前のViewからは外れる。
        /// </summary>
        /// <param name="plotView">新しいView</param>
        void IPlotModel.AttachPlotView(IPlotView plotView)
        {
            // Writes the base class's non-public view reference by reflection; a null view clears
            // it, and if the field is not found the call is skipped.
            PlotViewReferenceField?.SetValue(this, plotView == null ? null : new WeakReference(plotView));
        }
    }
}
