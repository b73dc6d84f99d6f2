/*
 * Runs ServoAmp's step 2 tuning, its checks before tuning starts, parameter renaming by motor
 * type, and the setup data file round trip against amps built by FakeDrive. The tuning tests also
 * set MotorAutoSetupManager.Instance.ServoAmp, which is shared state, and the assembly turns off
 * parallel test runs.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using OxyPlot;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MotorAutoSetup.Tests
{
    /// <summary>Step 2 runs through the host's callbacks.</summary>
    public class ServoAmpTuningTests
    {
        [Fact]
        public void CommandCurrentResponse_RunsTheLinearSetupMeasuresAndSendsTheCurrentGains()
        {
            var amp = FakeDrive.CreateAmp();
            var drive = new FakeDrive();
            drive.Attach(amp);
            // LinearAutoSetup and FFTParameter reach the amp through the manager, as in the window.
            MotorAutoSetupManager.Instance.ServoAmp = amp;

            // msg is passed as the failure text, so a failing run shows the reason the amp gave.
            Assert.True(amp.CommandCurrentResponse(out string msg), msg);

            // Distinct keeps the first-seen order, so this also checks that the three modes ran in
            // this sequence despite repeated polls.
            Assert.Equal(new[] { LinearAutoSetupData.Modes.TwoPhaseLock, LinearAutoSetupData.Modes.ScaleDirection, LinearAutoSetupData.Modes.DetectQvoltage }, drive.Modes.Distinct().ToArray());
            // The wave list ends up holding the full WaveGraphics.DataCount entries.
            Assert.Equal(WaveGraphics.DataCount, amp.WaveGraphics.MeasurementDataList.Count);
            Assert.Equal(new[] { 13, 14 }, drive.SentOne.Select(p => p.No).ToArray());
            // These gains follow from FakeDrive's FFT curve and CreateAmp's parameters, so
            // changing either one changes the expected values.
            Assert.Equal(new long[] { 195, 267 }, drive.SentOneValues.ToArray());
        }

        [Fact]
        public void CommandCurrentResponse_FailedParameterSend_StopsBeforeTheSetup()
        {
            var amp = FakeDrive.CreateAmp();
            var drive = new FakeDrive { SendAllResult = false };
            drive.Attach(amp);
            bool setupCalled = false;
            // Replacing the callback after Attach catches any call to it; the assignment
            // expression also yields true as the callback's result.
            amp.ExeLinearAutoSetup = d => setupCalled = true;

            Assert.False(amp.CommandCurrentResponse(out string msg));
            Assert.Equal(Resources.MsgErrorFailedSendParameter, msg);
            Assert.False(setupCalled);
            Assert.False(amp.IsStep2Tuning);
        }

        [Fact]
        public void CommandCurrentResponse_StopRequest_CancelsTheRun()
        {
            var amp = FakeDrive.CreateAmp();
            new FakeDrive().Attach(amp);
            // With the stop flag set before the run, it ends with false and the user-cancel
            // message.
            amp.IsStep2StopTuningClick = true;

            Assert.False(amp.CommandCurrentResponse(out string msg));
            Assert.Equal(Resources.MsgStopTuningForUserCancel, msg);
        }
    }

    /// <summary>Checks before tuning and the limits of step 1.</summary>
    public class ServoAmpRuleTests
    {
        [Fact]
        public void TuningStartFailedMsg_NamesTheFirstReasonThatApplies()
        {
            // Motor type 0 is None in the combo, which the motor-type check rejects.
            var amp = FakeDrive.CreateAmp(motorType: 0);
            amp.SetAmpStatus(ServoAmp.ConnectionState.Offline);
            // The checks come in a fixed order: offline, motor type, thrust limit, unsent
            // parameters, block operation. Each step below clears one reason to expose the next.
            Assert.Equal(Resources.AmpIsOffline, amp.TuningStartFailedMsg());

            amp.SetAmpStatus(ServoAmp.ConnectionState.Connected);
            Assert.Equal(Resources.MsgErrorSelectMotorType, amp.TuningStartFailedMsg());

            amp.Parameters.GetParameter(9, 0).DisplayValue = 1;
            amp.Parameters.GetParameter(0, 13).DisplayValue = 213;
            // Pr0.13 at 213 is rejected and at 212 is not, so for this amp the thrust limit lies
            // between the two.
            Assert.Equal(Resources.MsgErrorOverThrustLimit, amp.TuningStartFailedMsg());

            amp.Parameters.GetParameter(0, 13).DisplayValue = 212;
            // The display values now differ from the setting values, so the unsent-parameter
            // reason applies.
            Assert.Equal(Resources.MsgErrorUnsentParamerter, amp.TuningStartFailedMsg());

            amp.Parameters.CopySettingToDisplayValue();
            amp.Parameters.GetParameter(9, 0).DisplayValue = 1;
            // The motor type is set again after the copy to display values, then every display
            // value is copied to its setting, so nothing is left unsent.
            amp.Parameters.GetAllParameter().ForEach(p => p.SettingValue = p.DisplayValue);
            amp.IsValidBlockOpeFunc = () => true;
            Assert.Equal(Resources.MsgErrorIsValidBlockOpeFunc, amp.TuningStartFailedMsg());

            amp.IsValidBlockOpeFunc = () => false;
            // An empty string means tuning may start.
            Assert.Equal(string.Empty, amp.TuningStartFailedMsg());
        }
    }

    /// <summary>Names and units that follow the motor type (ConvertibleParameter).</summary>
    public class ConvertibleParameterTests
    {
        private static List<ConvertibleParameterParts> Parts()
        {
            return new List<ConvertibleParameterParts>
            {
                new ConvertibleParameterParts { Name = "Thrust", Unit = "N", IncreaseValue = 0.1, DecimalPlaces = 1 },
                new ConvertibleParameterParts { Name = "Torque", Unit = "Nm", IncreaseValue = 1, DecimalPlaces = 0 },
                new ConvertibleParameterParts { Name = "Force", Unit = "", IncreaseValue = 1, DecimalPlaces = 0 },
            };
        }

        [Fact]
        public void MotorTypeChange_RenamesConvertibleParameters()
        {
            var amp = FakeDrive.CreateAmp(motorType: 1);
            amp.Parameters.SetConvertibleParameter(FakeDrive.Param(9, 5, 10), Parts(), ConvertibleParameter.ConvertibleType.B3);

            // Changing the motor type's display value alone renames Pr9.5 to its Rotary part, with
            // no send in between.
            amp.Parameters.GetParameter(9, 0).DisplayValue = 2;
            Assert.Equal("Torque", amp.Parameters.GetParameter(9, 5).Name);
            Assert.Equal("Nm", amp.Parameters.GetParameter(9, 5).Unit);

            amp.Parameters.GetParameter(9, 0).DisplayValue = 0;
            Assert.Equal("Thrust", amp.Parameters.GetParameter(9, 5).Name);
            // With motor type 0, the reported type becomes LinearEqualVCM even though B3 was
            // registered.
            Assert.Equal(ConvertibleParameter.ConvertibleType.LinearEqualVCM, amp.Parameters.GetConvertibleParameter(9, 5).Type);
        }
    }

    /// <summary>Setup data files.</summary>
    public class MASFileIOTests
    {
        [Fact]
        public void SaveAndLoad_KeepsParametersWaveAndSettings()
        {
            var amp = FakeDrive.CreateAmp(motorType: 2);
            amp.Parameters.SetConvertibleParameter(FakeDrive.Param(9, 5, 10), new List<ConvertibleParameterParts>
            {
                new ConvertibleParameterParts { Name = "Thrust", Unit = "N", IncreaseValue = 1 },
                new ConvertibleParameterParts { Name = "Torque", Unit = "Nm", IncreaseValue = 1 },
                new ConvertibleParameterParts { Name = "Force", Unit = "N", IncreaseValue = 1 },
            }, ConvertibleParameter.ConvertibleType.B3);
            // The display value 1234 differs from the setting 1000 given by CreateAmp, and the
            // file must keep both.
            amp.Parameters.GetParameter(9, 13).DisplayValue = 1234;
            amp.WaveGraphics.MeasurementDataList.Add(new MeasurementData(1, 55));
            amp.WaveGraphics.SetMeasurementValue(1, 1, 66);
            amp.WaveGraphics.RealColor = OxyColors.Green;
            amp.LinearAutoSetupParameterStep2.ThrustCommandValue = 45;
            var data = new MASFileData
            {
                FileName = "run1",
                TimeStamp = new DateTime(2024, 5, 6, 7, 8, 9),
                AmpData = new AmpData("Series", "AMP1", "S1", new List<AmpData.CpuVer>(), new List<AmpData.CpuVerExt>()),
                Parameters = amp.Parameters,
                WaveGraphics = amp.WaveGraphics,
            };
            data.LinearAutoSetupParameter.Add(amp.LinearAutoSetupParameterStep2);
            // SaveMASFile receives a folder that doesn't exist yet.
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());

            Assert.Equal(MASFileIO.FileSaveResult.Success, MASFileIO.SaveMASFile(folder, data));
            // The saved file is FileName plus .lms; passing null instead of a series check loads
            // it whatever its amp number.
            Assert.Equal(MASFileIO.FileLoadResult.Success, MASFileIO.LoadMASFile(Path.Combine(folder, "run1.lms"), null, out MASFileData loaded));

            Assert.Equal("run1", loaded.FileName);
            Assert.Equal(data.TimeStamp, loaded.TimeStamp);
            Assert.Equal("AMP1", loaded.AmpData.AmpNum);
            var gain = loaded.Parameters.GetParameter(9, 13);
            Assert.Equal(1234, gain.DisplayValue);
            Assert.Equal(1000, gain.SettingValue);
            Assert.Equal("Torque", loaded.Parameters.GetParameter(9, 5).Name);
            // Values holds both the initial 55 and the 66 later set into slot 1.
            Assert.Equal(new[] { 55, 66 }, loaded.WaveGraphics.MeasurementDataList.Single().Values);
            Assert.Equal(OxyColors.Green, loaded.WaveGraphics.RealColor);
            // Index reads -1 after loading.
            Assert.Equal(-1, loaded.WaveGraphics.Index);
            Assert.Equal(45, loaded.LinearAutoSetupParameter.Single().ThrustCommandValue);
            Directory.Delete(folder, true);
        }

        [Fact]
        public void Load_RefusesOtherExtensionsAndOtherSeries()
        {
            string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
            var data = new MASFileData { FileName = "other", AmpData = new AmpData("B", "AMP9", "", null, null) };
            MASFileIO.SaveMASFile(folder, data);
            string path = Path.Combine(folder, "other.lms");

            // No .txt file exists on disk, so NotSupportExtension is decided from the name before
            // any attempt to open it.
            Assert.Equal(MASFileIO.FileLoadResult.NotSupportExtension, MASFileIO.LoadMASFile(Path.ChangeExtension(path, ".txt"), null, out _));
            // The predicate receives the amp number; AMP9 fails it, which gives DiffSeries and
            // leaves the out value null.
            Assert.Equal(MASFileIO.FileLoadResult.DiffSeries, MASFileIO.LoadMASFile(path, ampNum => ampNum == "AMP1", out MASFileData loaded));
            Assert.Null(loaded);
            Directory.Delete(folder, true);
        }
    }
}
