using System;
using System.IO;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Model.AmpConnect;
using SampleProject.Model.Device;
using SampleProject.Model.Entity.ParameterSettings;
using SampleProject.Model.Managers;
using Xunit;

public class StartSeriesTests
{
    // The device that the start's search lists (SAMPLEPROJECT_MOCK_DEVICE in test.runsettings).
    private static CyleVik.Device StartDevice() => MockManager.Instance.GetMockDevices().Single(d => d.SerialNo == "MOCK-START");

    // A fresh user folder (Mono's LocalApplicationData), as on a first start.
    static StartSeriesTests() => Environment.SetEnvironmentVariable("XDG_DATA_HOME", Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName);

    // The start's series database step (App.OnStartup): the shipped databases are copied into the user's DB folder.
    public StartSeriesTests()
    {
        if (SeriesDBInitializer.IsNeedInitialize())
        {
            SeriesDBInitializer.Initialize();
        }
    }

    // PanatermManager.ConnectMockModule builds an A6ServoAmp for a device whose series says IsA6.
    [Fact]
    public void The_start_identifies_its_mock_device_as_the_shipped_series()
    {
        var series = SeriesInfo.Instance.GetSeriesInfo(StartDevice().ProductNo);

        Assert.True(series.IsA6);
        Assert.Equal("A6SE", series.SeriesName);
    }

    // The amp's parameter list (PanatermManager.GetParameterDB) names each parameter in the saved language, which
    // AppSettings holds with the program's version.
    [Fact]
    public void The_start_reads_its_mock_amps_parameter_names_from_the_series_database()
    {
        var path = SeriesInfo.Instance.GetSeriesDBFilePath(SeriesInfo.Instance.GetDBName(StartDevice().ProductNo));

        var names = new SQLiteWrapper().Select<ParametersEntity>(path, "Parameters", null).Select(p => p.Name);

        Assert.Contains("Over-speed level setup", names);
    }
}
