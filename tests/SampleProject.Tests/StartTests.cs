using SampleProject.Drivers.PANATERM7.A6Command;
using Xunit;

public class StartTests
{
    // The test run names the start's mock device (SAMPLEPROJECT_MOCK_DEVICE in test.runsettings). The
    // device search builds ServoAmp, whose WPF fields Mono can't load, so the test asks the device
    // that the search would find for its alarms, as the mock link does.
    [Fact]
    public void The_mock_device_of_the_start_answers_with_no_alarm()
    {
        byte[] reply = new ComGetAlarms(1, 1).DummyResponse("MADLN05SE", "MOCK-START");

        Assert.NotNull(reply);
        Assert.Equal(new byte[] { 0, 0 }, new[] { reply[3], reply[4] });
    }
}
