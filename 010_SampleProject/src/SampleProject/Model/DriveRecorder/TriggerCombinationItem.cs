/*
 * Adds a TriggerCombination value to the shared combo box item base type.
 */
using SampleProject.Model.Common;
using SampleProject.Types.Enums;

namespace SampleProject.Model.DriveRecorder
{
    public class TriggerCombinationItem : CommonComboxItem
    {
        public TriggerCombination TriggerCombination { get; set; }
    }
}
