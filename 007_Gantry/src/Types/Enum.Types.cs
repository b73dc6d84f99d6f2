/*
 * Groups two enumerations as nested types of one container class: one names the phases of an
 * adjustment run and one names that run's status.
 */
namespace Gantry.Types
{
    public class Enums
    {
        public enum AdjustmentMode
        {
            Init,
            Prepare,
            BreakIn,
            Search,
            PostSearch,
            PostCompletion,
            Pause,
            Resume
        }

        public enum AdjustmentStatus
        {
            Ready,
            Progress,
            Paused,
            Error
        }
    }
}
