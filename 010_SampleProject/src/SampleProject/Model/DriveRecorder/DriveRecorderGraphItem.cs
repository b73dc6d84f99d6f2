/*
 * Finds drive recorder history waveforms by line tag in the PanatermManager singleton, so the base
 * graph item gets its data and cursor labels from them.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.ViewModel.WaveGraphic;
using System.Linq;

namespace SampleProject.Model.DriveRecorder
{
    /// <summary>
    /// ドライブレコーダのDriveRecorderGraphData変換用
    /// </summary>
    public class DriveRecorderGraphItem : WaveGraphicMeasurementGraphItem
    {
        public DriveRecorderGraphItem(int sequenceNo, ServoAmp amp) : base(sequenceNo, amp)
        {
        }

        public override WaveGraphicData GetData(string lineTag)
        {
            // Only entries with IsEnable set are searched; the first matching line tag wins, and
            // null is returned when none matches.
            foreach (var data in PanatermManager.Instance.DriveRecorderHistoryInfos.Where(x => x.IsEnable).ToList())
            {
                if (data.DriveRecorderWaveGraphicData.LineTag == lineTag)
                {
                    return data.DriveRecorderWaveGraphicData;
                }
            }

            return null;
        }

        public override string GetCursolDataName(WaveGraphicData data)
        {
            // Disabled entries are searched here too, and the null-conditional skips entries with
            // no waveform data.
            var displayData = PanatermManager.Instance.DriveRecorderHistoryInfos.FirstOrDefault(x => x.DriveRecorderWaveGraphicData?.LineTag == data.LineTag);

            if (displayData == null)
            {
                return data.DisplayName;
            }

            // Falls back to the waveform's own name when no entry matches or the entry's name is
            // null.
            return displayData.DisplayName ?? data.DisplayName;
        }
    }
}
