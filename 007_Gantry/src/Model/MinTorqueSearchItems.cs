/*
 * Mutable settings for the minimum-torque search and its warm-up run, each starting at a fixed
 * default; GantryManager exposes one shared instance, and GntFile stores most of the same members
 * by name.
 */
namespace Gantry.Model
{
    public class MinTorqueSearchItems
    {
        public int SelectedMethodIndex { get; set; } = 0;
        public int WarmUpDelta { get; set; } = 5;
        public long WarmUpSpeed { get; set; } = 50000;
        public long WarmUpAccelarationTime { get; set; } = 1000000;
        public int WarmUpCount { get; set; } = 1;
        public int WarmUpSkipTorque { get; set; } = 10;
        public int MaxDelta { get; set; } = 100;
        public int MaxDeltaMin { get; set; } = 1;
        public int SearchStep { get; set; } = 1;
        public int InterAxisTorqueDiffLimit { get; set; } = 50;
        public int InterAxisCmdPosErrorLimit { get; set; } = 50000;
    }
}
