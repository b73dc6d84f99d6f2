/*
 * Checks that refreshing the tuning results graph removes and then re-adds the wave of each
 * selected column in column order, skipping unselected columns. The events are observed through
 * the manager's delete and add handlers, with GetColumnWaveData reporting which wave is in hand
 * when each one fires.
 */
using MotorAutoSetup.Model;
using System.Collections.Generic;
using Xunit;

namespace MotorAutoSetup.Tests
{
    /// <summary>The tuning results graph follows the checked columns.</summary>
    public class TuningResultGraphTests
    {
        [Fact]
        public void UpdateGraph_RemovesAndAddsBackTheWaveOfEachCheckedColumn()
        {
            var manager = MotorAutoSetupManager.Instance;
            var columns = new List<TuningResultColumnData>();
            for (int i = 1; i <= 3; i++)
            {
                var file = new MASFileData { FileName = "run" + i, WaveGraphics = new WaveGraphics { Index = i } };
                // Column 2 is left unselected, so index 2 must appear in neither list.
                columns.Add(new TuningResultColumnData(file, true) { IsSelected = i != 2 });
            }
            var removed = new List<int>();
            var added = new List<int>();
            // -1 records an event that fired while no column wave was current.
            void Removed() => removed.Add(manager.GetColumnWaveData()?.Index ?? -1);
            void Added() => added.Add(manager.GetColumnWaveData()?.Index ?? -1);
            manager.ColumnDataSourceList = columns;
            manager.ReceiveDeleteGraphDataEventHandler += Removed;
            manager.ReceiveAddGraphDataEventHandler += Added;
            // The handlers and the column list are restored in finally because the manager is a
            // shared singleton.
            try
            {
                manager.UpdeteTuningResultGraph();
            }
            finally
            {
                manager.ReceiveDeleteGraphDataEventHandler -= Removed;
                manager.ReceiveAddGraphDataEventHandler -= Added;
                manager.ColumnDataSourceList = new List<TuningResultColumnData>();
            }

            Assert.Equal(new[] { 1, 3 }, removed);
            Assert.Equal(new[] { 1, 3 }, added);
        }
    }
}
