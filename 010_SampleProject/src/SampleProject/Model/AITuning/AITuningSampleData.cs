/*
 * Holds one recorded sample: its pattern number, drive count, waveform and the evaluation value
 * with its start time.
 */
using SampleProject.Model.WaveGraphic;

namespace SampleProject.Model.AITuning
{
    public class AITuningSampleData
    {
        public int PatternNo { get; set; }
        public int DriveTimes { get; set; }
        public WaveGraphicData WaveData { get; set; }
        public double EvaluationStartTime { get; set; }
        public double EvaluationValue { get; set; }
    }
}
