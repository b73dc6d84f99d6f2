/*
 * These tests check two things. First, that PANATERM7 and WELVAREX7 command objects build their
 * outgoing frame (CreateCommandbuffer followed by GetDataSection) and parse a reply body with
 * SetDataSection. Second, that the mock path answers them: events raised through MockApi reach
 * MockManager, and its device list decides what DummyResponse and MockCom give back. Every test
 * registers devices in the same MockManager.Instance, so each one uses serial numbers of its own.
 */
using System.Collections.Generic;
using System.Linq;
using System.Text;
using CyleVik;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Drivers.PANATERM7.A7Command;
using SampleProject.Drivers.WELVAREX7;
using SampleProject.Model.Managers;
using Xunit;

public class DriverTests
{
    /// <summary>
    /// Wraps one event name and device in the dictionary form that MockApi.RaiseEvent takes.
    /// </summary>
    private static void Raise(Types.EventName name, Device device)
    {
        var manager = MockManager.Instance; // registers its listener before the event
        new MockApi().RaiseEvent(new Dictionary<Types.EventName, Device> { { name, device } });
    }

    [Fact]
    public void A6_version_command_builds_its_frame_and_parses_the_reply_body()
    {
        // In the expected frame, byte 1 is TargetMotorNo 1 and the last byte is the constructor's
        // second argument 3.
        var command = new ComGetVersionAndRevisionA7(GetVersionAndRevisionSelectMainA7.CPU1Boot, 3) { TargetMotorNo = 1 };

        var frame = command.CreateCommandbuffer().Concat(command.GetDataSection()).ToArray();
        Assert.Equal(new byte[] { 2, 1, 0xC0, 0, 3 }, frame);
        // SendDataSize must count the header and the data section together, five bytes here.
        Assert.Equal(frame.Length, command.SendDataSize);

        // The reply body is two leading bytes, four text bytes and zero padding; the parsed text
        // keeps only the four text bytes.
        Assert.True(command.SetDataSection(new byte[] { 0, 3, 0x33, 0x2E, 0x31, 0x41, 0, 0 }));
        Assert.Equal("3.1A", command.VersionOrRevisionInfo);
    }

    [Fact]
    public void A7_nickname_command_puts_command_then_mode_in_its_header_and_parses_the_name()
    {
        var command = new ComGetA7AmpNickName { TargetMotorNo = 2 };

        // Motor number 2 lands in byte 1 of the header, and the data section is 0xFF followed by
        // six zeros.
        Assert.Equal(new byte[] { 7, 2, 0x0E, 0, 0, 0x00, 0x01, 0xFF, 0xFF }, command.CreateCommandbuffer());
        Assert.Equal(new byte[] { 0xFF, 0, 0, 0, 0, 0, 0 }, command.GetDataSection());

        // One leading byte, then the name padded with spaces to eight characters; NickName comes
        // back without the padding.
        var reply = new byte[] { 0 }.Concat(Encoding.ASCII.GetBytes("AXIS-1  ")).ToArray();
        Assert.True(command.SetDataSection(reply));
        Assert.Equal("AXIS-1", command.NickName);
    }

    [Fact]
    public void Mock_device_chosen_by_MockManager_answers_a_nickname_read()
    {
        // The second event reuses the serial number with a new name, so the answer must show the
        // later name, and Assert.Single shows the update did not add a second entry.
        Raise(Types.EventName.ADD_DEVICE, new Device("MADLN05SE", "MOCK-NAME") { NickName = "Old" });
        Raise(Types.EventName.UPDATE_ONLINESTATUS, new Device("MADLN05SE", "MOCK-NAME") { NickName = "Press" });
        var command = new ComGetA7AmpNickName();

        // DummyResponse returns null here yet still fills NickName, so the mock's answer is put
        // straight into the command.
        Assert.Null(command.DummyResponse("MADLN05SE", "MOCK-NAME"));

        Assert.Equal("Press", command.NickName);
        Assert.Single(MockManager.Instance.GetMockDevices(), d => d.SerialNo == "MOCK-NAME");
    }

    [Fact]
    public void MockCom_gives_timeout_for_a_removed_or_offline_mock_device()
    {
        // One device is added and then removed, and another is added offline; both must answer as
        // a timeout.
        Raise(Types.EventName.ADD_DEVICE, new Device("MADLN05SE", "MOCK-GONE"));
        Raise(Types.EventName.REMOVE_DEVICE, new Device("MADLN05SE", "MOCK-GONE"));
        Raise(Types.EventName.ADD_DEVICE, new Device("MADLN05SE", "MOCK-OFF") { IsOnline = false });

        foreach (var serial in new[] { "MOCK-GONE", "MOCK-OFF" })
        {
            var command = new ComGetVersionAndRevisionA7(GetVersionAndRevisionSelectMainA7.CPU1Boot, 0);
            // A failed send returns false, sets Result to Timeout and leaves the version as an
            // empty string.
            Assert.False(new MockCom("MADLN05SE", serial).SendCommand(command));
            Assert.Equal(Enums.CommandResultTypes.Timeout, command.Result);
            Assert.Equal(string.Empty, command.VersionOrRevisionInfo);
        }
    }

    // Motor auto setup's start (MotorAutoSetupControl.SetAmpData) parses the amp's CPU1 and CPU2
    // versions as "major.minor" numbers. MockCom's log needs the manager, which Mono can't load
    // (ServoAmp holds a WPF field), so the test hands each command the mock's reply as MockCom does.
    [Fact]
    public void Mock_amp_answers_numeric_CPU_versions_for_motor_auto_setup()
    {
        var cpu1 = new ComGetSoftVersionCpu1AndRevision();
        var cpu2 = new ComGetSoftVersionCpu2();
        foreach (CommandBase command in new CommandBase[] { cpu1, cpu2 })
        {
            // DummyResponse gives a whole frame, so skipping HeaderSize leaves the body that
            // SetDataSection parses.
            Assert.True(command.SetDataSection(command.DummyResponse("MADLN05SE", "MOCK-START").Skip(command.HeaderSize).ToArray()));
        }

        // Each version must split on '.' into exactly two short numbers, for CPU1 3 and 25.
        Assert.Equal(new short[] { 3, 25 }, cpu1.VersionInfo.Split('.').Select(short.Parse));
        Assert.Equal("1", cpu1.RevisionInfo);
        Assert.Equal(new short[] { 3, 10 }, cpu2.VersionInfo.Split('.').Select(short.Parse));
    }
}
