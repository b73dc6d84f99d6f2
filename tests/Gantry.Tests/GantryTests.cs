/*
 * Drives the shared GantryManager.Instance through reflection on its members, the way the window
 * uses it. Private methods are invoked by name. GntFile is reached by its type name and created
 * with Activator. The Axis1/Axis2 and TestRun1/TestRun2 backing fields are overwritten so the
 * manager talks to MockComm instances instead of real drives. Each test instance gets its own
 * temporary folder for .gnt and laser files, created in the constructor and deleted with its
 * contents in Dispose. Because the singleton keeps whatever an earlier test put in it, tests that
 * touch a drive install their own axes first.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Reflection;
using Gantry.Model;
using Gantry.ViewModel;
using Gantry.ViewModel.Pages;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using Minas6ToolComm.Drivers;
using Xunit;

namespace Gantry.Tests
{
    /// <summary>
    /// The gantry model through GantryManager, the way the window calls it: .gnt files, the
    /// electronic gear, the laser interferometer file, and the gantry table read and write over
    /// 008's MockComm. The WPF pages themselves don't run on Mono.
    /// </summary>
    public class GantryTests : IDisposable
    {
        /// <summary>
        /// Public is included along with NonPublic, so Call and Set find instance members of any
        /// accessibility; static members are not covered.
        /// </summary>
        private static readonly BindingFlags Internal = BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public;
        /// <summary>
        /// GetType returns null when no type has this full name, and every test using it would then
        /// fail on a null reference.
        /// </summary>
        private static readonly Type GntFileType = typeof(GantryManager).Assembly.GetType("Gantry.Model.GntFile");
        /// <summary>
        /// The GUID makes the folder name unique for each instance, and xUnit builds a new class
        /// instance for every test, so no two tests share files.
        /// </summary>
        private readonly string dir = Path.Combine(Path.GetTempPath(), "GantryTests_" + Guid.NewGuid().ToString("N"));

        public GantryTests()
        {
            Directory.CreateDirectory(dir);
        }

        public void Dispose()
        {
            // The recursive flag removes the files the test wrote along with the folder.
            Directory.Delete(dir, true);
        }

        /// <summary>
        /// The method is found by name alone, and the arguments go to Invoke by position; the
        /// result comes back boxed, or null for a void method.
        /// </summary>
        private static object Call(object target, string name, params object[] args)
        {
            return target.GetType().GetMethod(name, Internal).Invoke(target, args);
        }

        private static void Set(object target, string name, object value)
        {
            target.GetType().GetProperty(name, Internal).SetValue(target, value);
        }

        /// <summary>
        /// Replaces the drives behind Axis1 and Axis2 by writing their backing fields directly; the
        /// swap stays on the singleton after the test ends.
        /// </summary>
        private static void UseAxes(IComm axis1, IComm axis2)
        {
            typeof(GantryManager).GetField("<Axis1>k__BackingField", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(GantryManager.Instance, axis1);
            typeof(GantryManager).GetField("<Axis2>k__BackingField", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(GantryManager.Instance, axis2);
        }

        private string WriteLaserFile(params string[] body)
        {
            // The file name is always the same, so a second call in one test overwrites the first
            // file.
            var path = Path.Combine(dir, "laser.csv");
            // Every file gets these four lines before the data rows, so the rows passed in start
            // right after the Body line.
            var lines = new List<string> { "# laser interferometer", "Header", "FILE VERSION,1.0.0", "Body" };
            lines.AddRange(body);
            File.WriteAllLines(path, lines);
            return path;
        }

        [Fact]
        public void GntFileSavedAndLoadedAgainIsEqual()
        {
            // The true argument allows a non-public parameterless constructor to be used.
            var file = Activator.CreateInstance(GntFileType, true);
            Set(file, "Version", 1);
            Set(file, "Speed", 50000L);
            Set(file, "SearchStep", 3);
            Set(file, "Comment", "line 1\nline 2");
            Set(file, "Axis1", new Device { Model = "MADLN05BE", Serial = "A1", ElectricGearNumerator = 4, ElectricGearDenominator = 3, HomeOffset = -20, Polarity = 1 });
            var item = new AdjustmentItem { No = 1, AmpPosition = 100, CorrectionValue = -7, RunState = AdjustmentItem.RunStateTypes.AdjustedOK };
            item.SearchItems.Add(new SearchItem { PositionY1 = 100, PositionY2 = 93 });
            ((ObservableCollection<AdjustmentItem>)GntFileType.GetProperty("AdjustmentItems").GetValue(file)).Add(item);
            var path = Path.Combine(dir, "a.gnt");

            Assert.True((bool)Call(GantryManager.Instance, "SaveFile", path, file));
            var loaded = Call(GantryManager.Instance, "LoadFile", path);

            // file and loaded are different instances, so this passes only if GntFile compares by
            // content; the checks after it confirm that nested values survive the round trip too.
            Assert.Equal(file, loaded);
            var axis1 = (Device)GntFileType.GetProperty("Axis1").GetValue(loaded);
            Assert.Equal(4UL, axis1.ElectricGearNumerator);
            Assert.Equal(-20, axis1.HomeOffset);
            Assert.Equal(100, ((ObservableCollection<AdjustmentItem>)GntFileType.GetProperty("AdjustmentItems").GetValue(loaded))[0].AmpPosition);
        }

        [Fact]
        public void GntFileWithOnlyRepeatedCorrectionToggledIsNotEqual()
        {
            var saved = Activator.CreateInstance(GntFileType, true);
            // Builds edited from saved through the one-argument constructor. The first assert
            // shows the copy compares equal, so the second isolates IsRepeatedCorrection as a
            // field that Equals takes into account.
            var edited = Activator.CreateInstance(GntFileType, saved);
            Assert.Equal(saved, edited);

            Set(edited, "IsRepeatedCorrection", true);
            Assert.NotEqual(saved, edited);
        }

        [Fact]
        public void ElectricGearConvertsCommandAndPulseWithHalfUpRounding()
        {
            // The expected values match pulse = command × 3 / 2 rounded half up (4.5 → 5), and
            // back again 5 × 2 / 3 ≈ 3.33 → 3.
            Assert.Equal(5, ElectricGearUtility.ConvertToPulse(3, 3, 2));
            Assert.Equal(3, ElectricGearUtility.ConvertToCommand(5, 3, 2));
            // For a large ratio, 1000 × 8388608 / 10000 = 838860.8 rounds to 838861 pulses.
            // Converting back, 838861 × 10000 / 8388608 ≈ 1000.0002 rounds to 1000, so this round
            // trip loses nothing.
            Assert.Equal(1000, ElectricGearUtility.ConvertToCommand(ElectricGearUtility.ConvertToPulse(1000, 8388608, 10000), 8388608, 10000));
        }

        [Fact]
        public void ElectricGearRatiosCompareByValueWithoutOverflow()
        {
            // 2/4 and 1/2 are the same ratio even though neither number matches.
            Assert.True(ElectricGearUtility.IsErectricGearEqual(2, 4, 1, 2));
            Assert.False(ElectricGearUtility.IsErectricGearEqual(1, 3, 1, 2));
            // Cross-multiplying ulong.MaxValue × 2 would overflow a ulong, so this passes only if
            // the comparison avoids a plain 64-bit product.
            Assert.True(ElectricGearUtility.IsErectricGearEqual(ulong.MaxValue, 2, ulong.MaxValue, 2));
        }

        [Fact]
        public void LaserFileWithEvenStepsIsRead()
        {
            // Positions 0, 10.5 and 21 step evenly by 10.5; the #comment line is expected to be
            // skipped, which leaves three items.
            var path = WriteLaserFile("1,0,5", "2,10.5,6", "#comment", "3,21,-4");

            // LoadLaserFile's second parameter is an out parameter, so its value is read back from
            // args after Invoke rather than taken from Call's return value.
            var args = new object[] { path, null };
            var result = (int)typeof(GantryManager).GetMethod("LoadLaserFile", Internal).Invoke(GantryManager.Instance, args);
            var items = (ObservableCollection<LaserInterferometerItem>)args[1];

            // 0 means a complete read; the tests below get -1 for a rejected file and 1 for a
            // truncated one.
            Assert.Equal(0, result);
            Assert.Equal(3, items.Count);
            Assert.Equal(21m, items[2].Position);
            Assert.Equal(-4, items[2].CorrectionQuantity);
        }

        [Theory]
        [InlineData("1,0,5|2,10,6|3,25,7")]   // uneven step
        [InlineData("1,0,5|3,10,6")]          // numbers not in sequence
        [InlineData("1,0,5|2,x,6")]           // not a number
        [InlineData("1,0,5")]                 // one row
        public void LaserFileWithBadRowsIsRejected(string rows)
        {
            // The rows arrive '|'-separated so that one InlineData string can carry several lines.
            var path = WriteLaserFile(rows.Split('|'));

            // Call passes null for the out parameter and drops it; only the -1 return value is
            // checked.
            Assert.Equal(-1, (int)Call(GantryManager.Instance, "LoadLaserFile", path, null));
        }

        [Fact]
        public void LaserFileOver250RowsKeepsTheFirst250()
        {
            var rows = new List<string>();
            // Positions 10, 20, … 2600 step evenly by 10 with zero correction, so the row count is
            // the only thing out of bounds.
            for (int i = 1; i <= 260; i++) rows.Add(i + "," + (i * 10) + ",0");
            var args = new object[] { WriteLaserFile(rows.ToArray()), null };

            var result = (int)typeof(GantryManager).GetMethod("LoadLaserFile", Internal).Invoke(GantryManager.Instance, args);

            // 1 means the file was read but cut short at 250 rows.
            Assert.Equal(1, result);
            Assert.Equal(250, ((ObservableCollection<LaserInterferometerItem>)args[1]).Count);
        }

        [Fact]
        public void GantryTableIsReadFromAxisAndWrittenToAxis2Ram()
        {
            var axis1 = new MockComm(true);
            var axis2 = new MockComm(false);
            UseAxes(axis1, axis2);

            Assert.True((bool)Call(GantryManager.Instance, "ReadParams", GantryParameters.AxisTypes.Axis1));
            // These values come from the table the MockComm(true) axis already holds.
            Assert.Equal(100, GantryManager.Instance.ParamsAxis1.Count);
            Assert.Equal(10, GantryManager.Instance.ParamsAxis1.Step);

            // Count 2 matches the two entries in Values.
            var table = new GantryParameters { StartPosition = 500, Step = 20, Count = 2, Values = new List<int> { 3, -3 } };
            GantryManager.Instance.ParamsAxis2 = table;
            Assert.True((bool)Call(GantryManager.Instance, "WriteParams", GantryParameters.AxisTypes.Axis2, GantryParameters.WriteTypes.RAM));
            // Reading back from the mock itself shows what the manager actually sent to axis 2.
            Assert.True(axis2.ReadGantryParameters(out var written));
            Assert.Equal(500, written.StartPosition);
            Assert.Equal(new List<int> { 3, -3 }, written.Values);
        }

    
        [Fact]
        public void AxisControlTurnsServoOnAndMovesTheSelectedAxis()
        {
            // The speed, acceleration, deceleration and target objects of the positioning pages.
            GantryManager.Instance.ObjectsConfigs = new List<ObjectsConfig>
            {
                new ObjectsConfig { ObjectMainNo = 0x6081, Value = 1000 }, new ObjectsConfig { ObjectMainNo = 0x6083, Value = 100 },
                new ObjectsConfig { ObjectMainNo = 0x6084, Value = 100 }, new ObjectsConfig { ObjectMainNo = 0x607A, Value = 0 },
            };
            Call(GantryManager.Instance.Objects, "ObjectsToDic");
            var axis1 = new MockComm(true);
            var axis2 = new MockComm(false);
            UseAxes(axis1, axis2);
            // TestRunMock instances, each bound to one mock axis, replace the manager's test-run
            // drivers the same way UseAxes replaces the axes.
            typeof(GantryManager).GetField("<TestRun1>k__BackingField", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(GantryManager.Instance, new TestRunMock(axis1));
            typeof(GantryManager).GetField("<TestRun2>k__BackingField", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(GantryManager.Instance, new TestRunMock(axis2));
            var vm = new AxisControlPageVm();
            int servoEvents = 0, runEvents = 0;
            vm.UpdateServoStateEvent += (s, e) => servoEvents++;
            vm.UpdateAxisControlStateEvent += (s, e) => runEvents++;

            // ServoOn stays unavailable until axis1, the axis the page acts on here, is connected.
            Assert.False(vm.ServoOnCommand.CanExecute(null));   // not connected
            axis1.Connect(0);
            Assert.True(vm.ServoOnCommand.CanExecute(null));
            vm.ServoOnCommand.Execute(null);
            Assert.True(vm.IsServoOn);
            Assert.True(axis1.IsServoOn);
            // Only axis1 switches on, so the command touches just the selected axis.
            Assert.False(axis2.IsServoOn);
            Assert.Equal(1, servoEvents);

            vm.AbsolutePositioningPage.AbsolutePositionValue = 5000;
            vm.MoveCommand.Execute(null);
            // The move finishes asynchronously, so this polls for at most 100 × 20 ms = 2 s until
            // OnRunning clears and both state updates have arrived.
            for (int i = 0; i < 100 && (vm.OnRunning || runEvents < 2); i++) System.Threading.Thread.Sleep(20);
            Assert.False(vm.OnRunning);
            // The single move raises exactly two axis-control state updates.
            Assert.Equal(2, runEvents);
            Assert.True(vm.ServoOffCommand.CanExecute(null));
        }
    }
}
