using SampleProject.Model.WaveGraphic;
using SampleProject.Utility;
using Xunit;

public class ParameterCompareTests
{
    private static WaveGraphicData.LightParameter Light(string unit) => new WaveGraphicData.LightParameter(1002000, 1, 2, unit, "Gain", false);

    // Only cases with equal object indexes run here: any other case reads the "-" mark from
    // FontIcon's resources, and Mono fails to read this assembly's attributes (PresentationCore).
    [Fact]
    public void Compare_row_is_shared_only_when_the_units_match()
    {
        var info1 = new ViewParameterInfo(null, null, null, false) { ObjectIndex = "3001h-00h" };
        var info2 = new ViewParameterInfo(null, null, null, false) { ObjectIndex = "3001h-00h" };

        Assert.True(ParameterCompareUtility.IsViewSameLine(info1, Light("Hz"), info2, Light("Hz")));
        Assert.False(ParameterCompareUtility.IsViewSameLine(info1, Light("Hz"), info2, Light("%")));
    }
}
