using System;
using System.IO;
using System.Linq;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using Minas6Tools.Drivers.Commands;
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
            Assert.False(comm.GetObject(34, 3, out _));
        }
    }

    public class CommandTests
    {
        [Fact]
        public void WriteObjectFrameHasHeaderAndLittleEndianBody()
        {
            var command = new ComWriteSystemParameter(34, 2, 0x12345678);
            Assert.Equal(new byte[] { 6, 0, 0x47 }, command.CreateCommandbuffer());
            Assert.Equal(new byte[] { 34, 2, 0x78, 0x56, 0x34, 0x12 }, command.GetDataSection());
            Assert.Equal(9, command.SendDataSize);
            Assert.Equal(4, command.RecieveDataSize);
        }

        [Fact]
        public void ReadObjectsParsesEachEntryAndFillsUnusedSlots()
        {
            var command = new ComReadObjectParameters(
                new ComReadObjectParameters.InputTypes { Assort = 34, No = 55 },
                new ComReadObjectParameters.InputTypes { Assort = 34, No = 56 });
            var request = command.GetDataSection();
            Assert.Equal(new byte[] { 34, 55, 34, 56, 0xFF, 0xFF }, request.Take(6).ToArray());
            Assert.Equal(0, command.Data[1].Value);

            var reply = new byte[command.ResponseSize];
            reply[16] = 34;
            reply[17] = 56;
            BitConverter.GetBytes(-3).CopyTo(reply, 18);
            Assert.True(command.SetDataSection(reply));
            Assert.Equal(-3, command.Data[1].Value);
            Assert.Equal(56, command.Data[1].No);
        }

        [Fact]
        public void SerialNumberIsBuiltFromFourBytes()
        {
            var command = new ComGetSerial();
            command.SetDataSection(new byte[] { 12, 34, 0x39, 0x30, 0 });
            Assert.Equal("1234C345", command.Serial);
        }
    }

    public class TestRunTests
    {
        private const int Ready = 0x27 | 0x400;

        [Fact]
        public void ServoOnSucceedsWhenTheDriveIsEnabledAndFailsOnFault()
        {
            var drive = new FakeDrive(Ready);
            Assert.True(new TestRunA5CiA(drive).ServoOn());
            Assert.Equal(0x0F, drive.Objects[FakeDrive.Key(0x22, 0x02)]);

            Assert.False(new TestRunA5CiA(new FakeDrive(0x08)).ServoOn());
        }

        [Fact]
        public void SetMoveParamsBringsUpAReadyDriveAndWrapsLargeSpeeds()
        {
            var drive = new FakeDrive(0x07);
            Assert.True(new TestRunA5CiA(drive).SetMoveParams(0xFFFFFFFF, 100, 200, PositioningOption.Relative));
            Assert.Equal(new[] { 0x22, 0x02, 0x0F }, drive.Writes[0]);
            Assert.Equal(-1, drive.Objects[FakeDrive.Key(0x22, 0x2E)]);
            Assert.Equal(5, drive.Objects[FakeDrive.Key(0x22, 0x04)]);

            Assert.False(new TestRunA5CiA(new FakeDrive(0x21)).SetMoveParams(1, 1, 1, PositioningOption.Relative));
        }

        [Fact]
        public void MoveNeedsServoOnAndEndsWithTheStartBitCleared()
        {
            var drive = new FakeDrive(Ready) { IsServoOn = false };
            Assert.False(new TestRunA5CiA(drive).Move(100));
            Assert.Empty(drive.Writes);

            drive.IsServoOn = true;
            Assert.True(new TestRunA5CiA(drive).Move(-100));
            Assert.Equal(-100, drive.Objects[FakeDrive.Key(0x22, 0x23)]);
            Assert.Equal(0, drive.Objects[FakeDrive.Key(0x22, 0x02)] & 0x10);
        }

        [Fact]
        public void MoveDoneFollowsTheTargetReachedBit()
        {
            Assert.False(new TestRunA5CiA(new FakeDrive(0x27)).MoveDone());
            var drive = new FakeDrive(Ready);
            drive.Objects[FakeDrive.Key(0x33, 0x36)] = 0x11;
            Assert.True(new TestRunA5CiA(drive).MoveDone());
            Assert.Equal(0x01, drive.Objects[FakeDrive.Key(0x33, 0x36)]);
        }

        [Fact]
        public void WarmUpMovesBothAxesBackAndForth()
        {
            var axis1 = new FakeDrive(Ready);
            var axis2 = new FakeDrive(Ready);
            MultiAxisHelper.WarmUpSp(axis1, axis2, 100, 1000, 50, 2);
            foreach (var axis in new[] { axis1, axis2 })
            {
                var targets = axis.Writes.Where(w => w[0] == 0x22 && w[1] == 0x23).Select(w => w[2]);
                Assert.Equal(new[] { -100, 100, -100, 100 }, targets);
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
            Assert.False(tools.CloseDevice(tools.Myself, dev));
            Device seen = null;
            tools.CloseDeviceRequest = (t, d) => { seen = d; return true; };
            Assert.True(tools.CloseDevice(tools.Myself, dev));
            Assert.Same(dev, seen);
        }
    }
}
