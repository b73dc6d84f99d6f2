using System.Linq;
using SampleProject.Drivers;
using SampleProject.Model.Device;
using SampleProject.Model.Entity.ParameterSettings;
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

    // PanatermManager.GetParameterDB reads the "Parameters" table of the DB that the series names (PanatermManager
    // itself can't be loaded under Mono: it holds ServoAmp lists, whose WPF fields Mono can't load).
    [Fact]
    public void The_start_device_finds_its_parameters_in_its_series_DB()
    {
        string productNo = StartDevice().ProductNo;
        string path = SeriesInfo.Instance.GetSeriesDBFilePath(SeriesInfo.Instance.GetDBName(productNo));

        var inertiaRatio = new SQLiteWrapper().Select<ParametersEntity>(path, "Parameters", "ParameterId = @p0", 4000).Single();

        Assert.Equal(250, inertiaRatio.Value);
        Assert.True(inertiaRatio.IsEnable == 1 && inertiaRatio.ParentId < 0); // read by the start (A6ServoAmp.UpdateForOnline, ReadParameters)
        Assert.Equal("Inertia ratio", inertiaRatio.NameEN);
    }
}
