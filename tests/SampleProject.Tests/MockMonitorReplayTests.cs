/*
 * Checks that the A6 and A7 ComBulkReadArray mock answers play back each mock device's own
 * MonitorData rows, read as State.PositionDeviation. AddDevice gives each device rows whose first
 * column is a known value, so the state shows which row was played. One test alternates between a
 * three-row and a one-row device; the other reads a serial that MockManager never received.
 */
using System.Collections.Generic;
using System.Linq;
using CyleVik;
using SampleProject.Model.Managers;
using Xunit;
using A6BulkRead = SampleProject.Drivers.WELVAREX7.A6Command.ComBulkReadArray;
using A7BulkRead = SampleProject.Drivers.WELVAREX7.A7Command.ComBulkReadArray;

// The monitor's bulk read plays back a mock device's recorded rows; the play position is shared
// by every device.
public class MockMonitorReplayTests
{
    private static void AddDevice(string serial, params int[] firstColumn)
    {
        var manager = MockManager.Instance; // registers its listener before the event
        // Each value becomes a row of 30 copies, so 11, 12, 13 gives three rows.
        var device = new Device("MADLN05SE", serial) { MonitorData = firstColumn.Select(v => Enumerable.Repeat(v, 30).ToArray()).ToList() };
        new MockApi().RaiseEvent(new Dictionary<Types.EventName, Device> { { Types.EventName.ADD_DEVICE, device } });
    }

    [Fact]
    public void Bulk_reads_alternating_between_mock_devices_with_fewer_and_more_rows_play_each_ones_rows()
    {
        AddDevice("MOCK-ROWS3", 11, 12, 13);
        AddDevice("MOCK-ROWS1", 21);

        var a7 = new A7BulkRead(0);
        var a6 = new A6BulkRead(0);
        // The last read is on the one-row device, so whatever the shared position has reached,
        // both states must hold that device's only row, 21.
        foreach (var serial in new[] { "MOCK-ROWS1", "MOCK-ROWS3", "MOCK-ROWS3", "MOCK-ROWS1" })
        {
            a7.DummyResponse("MADLN05SE", serial);
            a6.DummyResponse("MADLN05SE", serial);
        }

        Assert.Equal(21, a7.State.PositionDeviation);
        Assert.Equal(21, a6.State.PositionDeviation);
    }

    [Fact]
    public void A6_bulk_read_for_an_unknown_mock_device_leaves_the_state_as_it_was()
    {
        var command = new A6BulkRead(0);

        // For an unknown serial the answer is null and State keeps its initial 0.
        Assert.Null(command.DummyResponse("MADLN05SE", "MOCK-NONE"));
        Assert.Equal(0, command.State.PositionDeviation);
    }
}
