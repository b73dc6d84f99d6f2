using System;
using System.Globalization;
using SampleProject.Utility;
using SampleProject.ViewModel.Alarm;
using Xunit;

public class DateTimeHelperTests
{
    // The nanosecond unit shows DateTime's seven fraction digits and two zeros for the digits it cannot hold.
    [Fact]
    public void Nanosecond_format_shows_nine_fraction_digits()
    {
        var culture = CultureInfo.DefaultThreadCurrentCulture;
        CultureInfo.DefaultThreadCurrentCulture = new CultureInfo("ja-JP");
        try
        {
            var time = new DateTime(2020, 1, 2, 3, 4, 5).AddTicks(1234567);

            Assert.EndsWith(" 3:04:05.123456700", DateTimeHelper.GetDateTimeFormat(time, TimeUnitFormats.NS));
        }
        finally
        {
            CultureInfo.DefaultThreadCurrentCulture = culture;
        }
    }
}
