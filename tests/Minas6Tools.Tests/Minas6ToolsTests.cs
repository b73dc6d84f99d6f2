/*
 * Tests the drive layer against FakeDrive, whose status, mode, polarity and control-word answers
 * are set per test. Each test then checks the object writes that TestRunA5CiA and MultiAxisHelper
 * leave behind. FakeDrive records every write in order and keeps the last value written to each
 * object. A6Comm is checked without a USB driver, and ToolsComm's close request is checked with
 * its handler absent and then present.
 */
using System;
using System.IO;
using System.Linq;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using Minas6ToolComm.Drivers;
using Xunit;

namespace Minas6Tools.Tests
{
    public class CommTests
    {
        [Fact]
        public void A6CommWithoutUsbDriverReportsErrorAndNotConnected()
        {
            var comm = new A6Comm();
            Assert.Equal(ConnectResults.Error, comm.Connect(0));
            Assert.False(comm.IsConnected);
            // GetObject also fails after a failed Connect, not just the connection itself.
            Assert.False(comm.GetObject(34, 3, out _));
        }
    }

    public class TestRunTests
    {
        /// <summary>
        /// The status FakeDrive reports at 0x22/0x03 for a drive that accepts servo on and moves
        /// (0x27 | 0x400 = 0x427); the other statuses used below give the failing and in-between
        /// cases.
        /// </summary>
        private const int Ready = 0x27 | 0x400;

        [Fact]
        public void ServoOnSucceedsWhenTheDriveIsEnabledAndFailsOnFault()
        {
            var drive = new FakeDrive(Ready);
            Assert.True(new TestRunA5CiA(drive).ServoOn());
            // After a successful ServoOn, the control word at 0x22/0x02 holds 0x0F.
            Assert.Equal(0x0F, drive.Objects[FakeDrive.Key(0x22, 0x02)]);

            Assert.False(new TestRunA5CiA(new FakeDrive(0x08)).ServoOn());
        }

        [Fact]
        public void SetMoveParamsBringsUpAReadyDriveAndWrapsLargeSpeeds()
        {
            var drive = new FakeDrive(0x07);
            Assert.True(new TestRunA5CiA(drive).SetMoveParams(0xFFFFFFFF, 100, 200, PositioningOption.Relative));
            // With status 0x07, 0x0F goes to the control word as the very first write, before any
            // move parameter.
            Assert.Equal(new[] { 0x22, 0x02, 0x0F }, drive.Writes[0]);
            // 0xFFFFFFFF keeps its 32 bits when stored in the int object 0x22/0x2E, so it reads
            // back as -1.
            Assert.Equal(-1, drive.Objects[FakeDrive.Key(0x22, 0x2E)]);
            // Relative positioning ends up as 5 in 0x22/0x04.
            Assert.Equal(5, drive.Objects[FakeDrive.Key(0x22, 0x04)]);

            Assert.False(new TestRunA5CiA(new FakeDrive(0x21)).SetMoveParams(1, 1, 1, PositioningOption.Relative));
        }

        [Fact]
        public void MoveNeedsServoOnAndEndsWithTheStartBitCleared()
        {
            var drive = new FakeDrive(Ready) { IsServoOn = false };
            Assert.False(new TestRunA5CiA(drive).Move(100));
            // While the servo is off, Move writes nothing at all.
            Assert.Empty(drive.Writes);

            drive.IsServoOn = true;
            Assert.True(new TestRunA5CiA(drive).Move(-100));
            Assert.Equal(-100, drive.Objects[FakeDrive.Key(0x22, 0x23)]);
            // Bit 0x10 of the control word, the start bit in the test name, is clear once Move
            // returns.
            Assert.Equal(0, drive.Objects[FakeDrive.Key(0x22, 0x02)] & 0x10);
        }

        [Fact]
        public void MoveDoneFollowsTheTargetReachedBit()
        {
            Assert.False(new TestRunA5CiA(new FakeDrive(0x27)).MoveDone());
            var drive = new FakeDrive(Ready);
            // Reads of 0x33/0x51 are answered from 0x33/0x36. With 0x11 there and a ready status,
            // MoveDone returns true and only 0x01 is left, so it clears bit 0x10.
            drive.Objects[FakeDrive.Key(0x33, 0x36)] = 0x11;
            Assert.True(new TestRunA5CiA(drive).MoveDone());
            Assert.Equal(0x01, drive.Objects[FakeDrive.Key(0x33, 0x36)]);
        }

        [Fact]
        public void SetMoveOriginParamsWritesTheHomeOffset()
        {
            var drive = new FakeDrive(Ready);
            Assert.True(new TestRunA5CiA(drive).SetMoveOriginParams(35, 100, 50, 0, 500, 1000, 100, 5000));
            // The fifth argument, 500, must show up as a write to 0x22/0x27.
            Assert.Contains(drive.Writes, w => w[0] == 0x22 && w[1] == 0x27 && w[2] == 500);
        }

        [Fact]
        public void WarmUpMovesBothAxesBackAndForth()
        {
            var axis1 = new FakeDrive(Ready);
            var axis2 = new FakeDrive(Ready);
            // With these arguments, each axis receives the targets -100, 100, -100, 100 at
            // 0x22/0x23.
            MultiAxisHelper.WarmUpSp(axis1, axis2, 100, 1000, 50, 2);
            foreach (var axis in new[] { axis1, axis2 })
            {
                var targets = axis.Writes.Where(w => w[0] == 0x22 && w[1] == 0x23).Select(w => w[2]);
                Assert.Equal(new[] { -100, 100, -100, 100 }, targets);
            }
        }

        [Fact]
        public void WarmUpWithSCurveMovesBothAxesBackAndForthAtTheWarmUpSpeed()
        {
            var axis1 = new FakeDrive(Ready);
            var axis2 = new FakeDrive(Ready);
            MultiAxisHelper.WarmUp(axis1, axis2, 100, 1000, 50, 2);
            foreach (var axis in new[] { axis1, axis2 })
            {
                var targets = axis.Writes.Where(w => w[0] == 0x22 && w[1] == 0x23).Select(w => w[2]);
                Assert.Equal(new[] { -100, 100, -100, 100 }, targets);
                // The speed left in 0x22/0x2E on each axis is 1000, the second argument.
                Assert.Equal(1000, axis.Objects[FakeDrive.Key(0x22, 0x2E)]);
            }
        }
    }

    public class ToolsCommTests
    {
        [Fact]
        public void CloseRequestForThisProcessGoesToItsHandler()
        {
            var tools = ToolsComm.Instance;
            var dev = new Device { Model = "M", Serial = "S" };
            tools.CloseDeviceRequest = null;
            // With no handler set, CloseDevice returns false.
            Assert.False(tools.CloseDevice(tools.Myself, dev));
            Device seen = null;
            tools.CloseDeviceRequest = (t, d) => { seen = d; return true; };
            Assert.True(tools.CloseDevice(tools.Myself, dev));
            // The handler receives the same Device instance that was passed in.
            Assert.Same(dev, seen);
        }
    }
}
