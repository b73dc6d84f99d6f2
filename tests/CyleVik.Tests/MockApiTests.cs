/*
 * Tests for CyleVik's mock interface: an event raised through one MockApi instance reaches a
 * callback registered through another, and AmpState's copy constructor carries over its alarm,
 * derating and pressure values.
 */
using System.Collections.Generic;
using CyleVik;
using CyleVik.Models;
using Xunit;

public class MockApiTests
{
    [Fact]
    public void Event_raised_through_MockApi_reaches_the_registered_callback_with_its_device()
    {
        var callback = new EventCallback();
        MockEventArg received = null;
        callback.OnEvent += e => received = e;
        // Registration and raising go through two separate MockApi instances, so the test passes
        // only if registered listeners are shared across instances.
        new MockApi().RegistEventListener(callback.Callback);

        var device = new Device("MADLN05SE", "P12345");
        new MockApi().RaiseEvent(new Dictionary<Types.EventName, Device> { { Types.EventName.ADD_DEVICE, device } });

        // Assert.Same requires the very Device object that was raised, not an equal copy. The
        // text-data map stays empty when only parameters are raised.
        Assert.Same(device, received.SharedParameters[Types.EventName.ADD_DEVICE]);
        Assert.Empty(received.SharedTextDatas);
    }

    [Fact]
    public void A_copied_drive_state_keeps_the_derating_and_pressure_values()
    {
        var copy = new AmpState(new AmpState { AlarmNo = 12, AmpDeratingMonitor = 3, PressureDirection = 1, PressureActual = 250, PressureDeviation = -4 });
        Assert.Equal(new[] { 12, 3, 1, 250, -4 }, new[] { copy.AlarmNo, copy.AmpDeratingMonitor, copy.PressureDirection, copy.PressureActual, copy.PressureDeviation });
    }
}
