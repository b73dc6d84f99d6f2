/*
 * Ties one drive recorder waveform to a plotted item and keeps the item's data name in step with
 * that waveform's display name.
 */
using SampleProject.Model.WaveGraphic;
using System.Windows.Media;
using System.Windows;
using SampleProject.ViewModel.WaveGraphic;
using System.Linq.Expressions;

namespace SampleProject.Model.DriveRecorder
{
	public class DriveRecorderGraphTargetMeasureData : GraphTargetMeasureData
    {
        private bool isDigital;

        public DriveRecorderGraphTargetMeasureData(DriveRecorderWaveGraphicData waveGraphicData, ushort code, string itemName, Color lineColor, bool isDigital) : base(waveGraphicData, code, itemName, lineColor, isDigital)
        {
            WaveGraphicData = waveGraphicData;
            Code = code;
            // DataName comes from the waveform, not from itemName.
            DataName = waveGraphicData.DisplayName;
            ItemName = itemName;
            LineColor = lineColor;
            this.isDigital = isDigital;
        }
        
        public DriveRecorderWaveGraphicData WaveGraphicData { get; set; }

        public override void UpdateDataName()
        {
            // Re-reads the waveform's current display name, so a renamed history entry is shown
            // after this call.
            DataName = WaveGraphicData.DisplayName;
        }
    }
}
