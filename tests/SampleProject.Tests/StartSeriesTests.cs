using System.Linq;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using Xunit;

public class StartSeriesTests
{
    // The device that the start's search lists (SAMPLEPROJECT_MOCK_DEVICE in test.runsettings).
    private static CyleVik.Device StartDevice() => MockManager.Instance.GetMockDevices().Single(d => d.SerialNo == "MOCK-START");

    // PanatermManager.ConnectMockModule builds an A6ServoAmp for a device whose series says IsA6.
    [Fact]
    public void The_start_identifies_its_mock_device_as_the_shipped_series()
    {
        var series = SeriesInfo.Instance.GetSeriesInfo(StartDevice().ProductNo);

        Assert.True(series.IsA6);
        Assert.Equal("A6SE", series.SeriesName);
    }
}
