/*
 * Describes a communication cycle setting, with codes that choose a fixed 500 or 1000 cycle or an
 * extended cycle. It also checks whether an extended cycle value is one of six allowed values.
 */
namespace SampleProject.Model.CommunicationSetting
{
    public class RtexCycle
    {
        /// <summary>
        /// Only these six exact values pass; any other value, including 0, gives false.
        /// </summary>
        public string CycleDividedByUpdateCycle { get; set; }
        public int Cycle { get; set; }
		public int UpdateCycle { get; set; }
        public int CycleExt { get; set; }

        public enum CycleSetting : long
        {
            UseRtexExpantionConfig = -1,
            Use500us = 3,
            Use1000us = 6,
        };

        public static bool IsEnableCycleExt(long cycleExt)
        {
            if (cycleExt == 62500 || cycleExt == 125000 || cycleExt == 250000 || cycleExt == 500000 ||
                cycleExt == 1000000 || cycleExt == 2000000)
            {
                return true;
            }
            return false;
        }
    }
}
