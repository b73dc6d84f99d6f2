using System.Collections.Generic;
using CyleVik;
using Xunit;

public class MockApiTests
{
    [Fact]
    public void Event_raised_through_MockApi_reaches_the_registered_callback_with_its_device()
    {
        var callback = new EventCallback();
        MockEventArg received = null;
        callback.OnEvent += e => received = e;
        new MockApi().RegistEventListener(callback.Callback);

        var device = new Device("MADLN05SE", "P12345");
        new MockApi().RaiseEvent(new Dictionary<Types.EventName, Device> { { Types.EventName.ADD_DEVICE, device } });

        Assert.Same(device, received.SharedParameters[Types.EventName.ADD_DEVICE]);
        Assert.Empty(received.SharedTextDatas);
    }
}
