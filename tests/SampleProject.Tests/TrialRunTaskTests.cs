/*
 * These tests run the trial-run tasks TaskStep and TaskRunZphase against a fake drive instead of a
 * real connection. Each Proccess call hands a ComStep to the drive and returns the MotorStatus
 * that follows. The drive records each mode it is sent. It answers with its status byte and
 * position, or with a Timeout for its FailMode. Tests change State and Position between calls to
 * set what the next poll sees.
 */
using System;
using System.Collections.Generic;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Model.TrialRun;
using SampleProject.Types.Enums;
using Xunit;
using static SampleProject.Drivers.WELVAREX7.Enums;

public class TrialRunTaskTests
{
    // A drive that answers each trial-run command with its status byte and position, or fails the one mode it is told to.
    private class Drive : ICom
    {
        /// <summary>
        /// Byte 0 of every reply.
        /// </summary>
        public byte State;
        /// <summary>
        /// Bytes 2 to 5 of every reply, in BitConverter's layout.
        /// </summary>
        public int Position;
        public ComStepMode? FailMode;
        /// <summary>
        /// Modes in the order they were sent, so tests can count a given command.
        /// </summary>
        public readonly List<ComStepMode> Sent = new List<ComStepMode>();

        /// <summary>
        /// The accessors are empty, so the event never fires.
        /// </summary>
        public event Action<object, int> ConnectionChanged { add { } remove { } }
        public long ConnectionHandle { get; set; }
        public int TargetControllerId { get; set; }
        public bool IsUsbBP { get; set; }
        public bool SendCommand(CommandBase command) => this.SendCommandForGetMotorError(command);
        public bool Connect() => true;
        public bool DisConnect() => true;

        public bool SendCommandForGetMotorError(CommandBase command)
        {
            // Any command that is not a ComStep throws InvalidCastException here.
            var step = (ComStep)command;
            this.Sent.Add(step.Mode);
            if (step.Mode == this.FailMode)
            {
                step.Result = CommandResultTypes.Timeout;
                return false;
            }
            step.Result = CommandResultTypes.OkResponse;
            // A six-byte reply: status in byte 0, byte 1 left zero, and the position after it.
            var reply = new byte[6];
            reply[0] = this.State;
            BitConverter.GetBytes(this.Position).CopyTo(reply, 2);
            return step.SetDataSection(reply);
        }
    }

    /// <summary>
    /// Status bits that the tests put in byte 0.
    /// </summary>
    private const byte Moving = 0x01;
    private const byte RS485Error = 0x40;

    // A step of 50 within -100..100 whose poll finds the motor moving at 150, past the limit.
    private static TaskStep StepPastLimit(Drive drive, ComStep comStep)
    {
        var task = new TaskStep(drive);
        // The first Proccess starts the step and stays in Step. The second sees the motor moving
        // at 150, past the upper bound of 100, and still returns Step.
        task.SetStatus(new TaskStep.TaskParameterStep(MotorRotateDirection.Plus, 50, 100, 10, 100, -100));
        Assert.Equal(MotorStatus.Step, task.Proccess(ref comStep));
        drive.State = Moving;
        drive.Position = 150;
        Assert.Equal(MotorStatus.Step, task.Proccess(ref comStep));
        return task;
    }

    [Fact]
    public void Step_past_its_limit_ends_in_Error_when_the_emergency_stop_is_not_sent()
    {
        // The emergency stop sent after the limit is passed times out, so the task must end in
        // Error.
        var drive = new Drive { FailMode = ComStepMode.EMERGENCY_STOP };
        var comStep = new ComStep(0);
        var task = StepPastLimit(drive, comStep);

        Assert.Equal(MotorStatus.Error, task.Proccess(ref comStep));
    }

    [Fact]
    public void Step_past_its_limit_stops_only_once_the_motor_has_halted()
    {
        var drive = new Drive();
        var comStep = new ComStep(0);
        var task = StepPastLimit(drive, comStep);

        // While the motor keeps moving, polls stay in Step. Stop comes only when the status byte
        // clears, and the emergency stop is sent just once across all the polls.
        Assert.Equal(MotorStatus.Step, task.Proccess(ref comStep));
        Assert.Equal(MotorStatus.Step, task.Proccess(ref comStep));
        drive.State = 0;
        Assert.Equal(MotorStatus.Stop, task.Proccess(ref comStep));
        Assert.Single(drive.Sent, ComStepMode.EMERGENCY_STOP);
    }

    [Fact]
    public void Z_phase_move_that_stops_with_a_drive_error_or_a_failed_poll_reports_Error()
    {
        // One drive reports the RS485 error bit, and the other times out on GET_ERROR_CODE; both
        // must lead to Error on the second call.
        foreach (var drive in new[] { new Drive { State = RS485Error }, new Drive { FailMode = ComStepMode.GET_ERROR_CODE } })
        {
            var comStep = new ComStep(0);
            var task = new TaskRunZphase(drive);
            task.SetStatus(new TaskRunZphase.TaskParameterRunZphase(100, 10));

            // The first call starts the move and reports RunZphase.
            Assert.Equal(MotorStatus.RunZphase, task.Proccess(ref comStep));
            Assert.Equal(MotorStatus.Error, task.Proccess(ref comStep));
        }
    }
}
