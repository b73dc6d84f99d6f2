/*
 * Copies the extended logical input and output signal bytes, each packed into a 32-bit value by
 * BitValueUtility, plus a block number, onto the given monitor data object.
 */
using BlockEditor2.Model;
using SampleProject.Model.Monitor;
using SampleProject.Utility;

namespace SampleProject.Model.BlockEditor
{
    public class BlockEditorMonitorDataAdapter
    {
        public static MonitorData Convert(MonitorData monitorData, ExtendLogicalSignals extendLogicalSignals, int blockNumber)
        {
            monitorData.SignalInData = BitValueUtility.BytesToUInt32(extendLogicalSignals.ExtendedLogicalInputSignal);
            monitorData.SignalOutData = BitValueUtility.BytesToUInt32(extendLogicalSignals.ExtendedLogicalOutputSignal);
            monitorData.BlockNumber = blockNumber;

            // Returns the same instance that was passed in, not a new one, so the caller's object
            // already holds the new values.
            return monitorData;
        }
    }
}
