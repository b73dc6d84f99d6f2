/*
 * Turns a control mode entity's numeric flags into booleans for position, speed and torque, and
 * offers combined checks for each pair of modes.
 */
using SampleProject.Model.Entity.Common;

namespace SampleProject.Model.Common
{
    public class ControlMode
    {
        public ControlMode(ControlModeEntity entity)
        {
            // 255, 0, 1が入っている想定
            this.IsEnablePosition = entity.IsEnablePosition == 1;
            // A mode is enabled only by exactly 1. The value 0, 255 or any other value reads as
            // disabled.
            this.IsEnableSpeed = entity.IsEnableSpeed == 1;
            this.IsEnableTorque = entity.IsEnableTorque == 1;
        }

        public bool IsEnablePosition { get; set; }

        public bool IsEnableSpeed { get; set; }

        public bool IsEnableTorque { get; set; }

        public bool IsEnablePositionAndSpeed => IsEnablePosition && IsEnableSpeed;

        public bool IsEnablePositionAndTorque => IsEnablePosition && IsEnableTorque;

        public bool IsEnableSpeedAndTorque => IsEnableSpeed && IsEnableTorque;
    }
}
