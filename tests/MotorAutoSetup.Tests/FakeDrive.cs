/*
 * Stands in for the amplifier. CreateAmp builds an online ServoAmp holding the parameters the
 * tuning reads, and Attach plugs each ServoAmp callback into this object. Single parameter sends
 * and linear setup modes are recorded, and requests get canned answers. Reads copy setting values
 * back, and linear setup polls alternate between running and a result. Wave data arrives in phases
 * of 32 blocks, FFT data in 64-entry chunks, and the FFT computation fills in a falling gain and
 * phase.
 */
using MotorAutoSetup.Model;
using System.Collections.Generic;

namespace MotorAutoSetup.Tests
{
    /// <summary>
    /// Test helper: an amplifier that answers ServoAmp's callbacks the way the host program's
    /// drive commands do, and an amp filled with the parameters the setup reads.
    /// </summary>
    internal class FakeDrive
    {
        /// <summary>
        /// SentOne and SentOneValues grow together, one entry per single send, so index i in both
        /// lists refers to the same send.
        /// </summary>
        public readonly List<ParametersConfig> SentOne = new List<ParametersConfig>();
        public readonly List<long> SentOneValues = new List<long>();
        public readonly List<LinearAutoSetupData.Modes> Modes = new List<LinearAutoSetupData.Modes>();
        public bool SendAllResult = true;
        public LinearAutoSetupData.Status LinearResult = LinearAutoSetupData.Status.Success;
        /// <summary>
        /// The count is shared across modes, so the running/result alternation carries on from one
        /// mode to the next instead of restarting.
        /// </summary>
        private int linearCalls;
        /// <summary>
        /// Block index 0–31 within the current wave phase; it returns to 0 when a phase ends.
        /// </summary>
        private int waveBlock;

        public static ParametersConfig Param(int assort, int no, long value, string[] items = null)
        {
            // A combo parameter (items given) gets the range 0..100000, any other parameter
            // -100000..100000; the name follows the pattern Pr<assort>.<no>.
            return new ParametersConfig(assort, no, "Pr" + assort + "." + no, items == null ? ParametersConfig.InputTypes.None : ParametersConfig.InputTypes.Combo,
                "", value, 100000, items == null ? -100000 : 0, items, 1, 0, 0);
        }

        public static ServoAmp CreateAmp(long motorType = 1)
        {
            var amp = new ServoAmp { MinimumSamplingCycle = 50000 };
            // Pr9.0 is the motor-type combo, so 0 selects None and the default 1 selects Linear.
            amp.Parameters.SetParameters(Param(9, 0, motorType, new[] { "None", "Linear", "Rotary", "VCM" }));
            foreach (var p in new[] { new[] { 9, 6, 100 }, new[] { 9, 7, 300 }, new[] { 0, 13, 200 }, new[] { 9, 13, 1000 }, new[] { 9, 14, 1000 },
                new[] { 9, 11, 0 }, new[] { 16, 3, 256 }, new[] { 9, 1, 100 }, new[] { 9, 2, 2000 } })
            {
                amp.Parameters.SetParameters(Param(p[0], p[1], p[2]));
            }
            // The amp goes online only after all parameters exist.
            amp.SetAmpStatus(ServoAmp.ConnectionState.Online);
            return amp;
        }

        public void Attach(ServoAmp amp)
        {
            // Send-all changes no values and just returns SendAllResult, so a test can make it
            // fail.
            amp.SendParametersEvent = p => this.SendAllResult;
            amp.ReadParametersEvent = p =>
            {
                // Each SettingValue is written back as the value, as if the drive returned exactly
                // what was set.
                foreach (var c in p.GetAllParameter())
                {
                    p.SetValue(c.Assort, c.No, c.SettingValue);
                }
                return true;
            };
            amp.SendParameterEvent = p => { this.SentOne.Add(p); this.SentOneValues.Add(p.Value); return true; };
            amp.ExeLinearAutoSetup = this.ExeLinearAutoSetup;
            amp.StartWaveGraphic = wg => true;
            amp.GetWaveGraphicData = this.GetWaveGraphicData;
            amp.GetPNVoltage = f => { f.PNvoltage = 283; return true; };
            amp.StartFFT = f => { f.NowStatus = FFTParameter.Status.Sampling; return true; };
            amp.GetFFTData = this.GetFFTData;
            amp.ExecFFT = this.ExecFFT;
        }

        private bool ExeLinearAutoSetup(LinearAutoSetupData data)
        {
            // Starts as 18 zero bytes; a Check poll receives them unchanged.
            var recv = new byte[18];
            if (data.SendMode != LinearAutoSetupData.Modes.Check)
            {
                // The first poll of a command reports it running, the next one its result.
                this.Modes.Add(data.SendMode);
                this.linearCalls++;
                recv[0] = (byte)(this.linearCalls % 2 == 1 ? LinearAutoSetupData.Status.Execute : this.LinearResult);
                recv[1] = (byte)LinearAutoSetupData.TwoPhaseLockInfo.StopZero;
            }
            data.SetRecvData(recv);
            return true;
        }

        /// <summary>Host order: 32 blocks of real current while Waiting, then 32 of command current.</summary>
        private bool GetWaveGraphicData(WaveGraphics wg)
        {
            for (int i = 0; i < 32; i++)
            {
                // Addresses run 1..1024 over 32 blocks of 32: block 0 covers 1–32 and block 31
                // covers 993–1024.
                int address = this.waveBlock * 32 + i + 1;
                if (wg.NowStatus == WaveGraphics.Status.Over)
                {
                    // In the Over state, new entries are added with address × 12 below 100 and
                    // 1000 from there on; for example, address 50 gives 600.
                    wg.MeasurementDataList.Add(new MeasurementData(address, address < 100 ? address * 12 : 1000));
                }
                else
                {
                    // In any other state, value slot 1 of an existing address is set to 1000.
                    wg.SetMeasurementValue(address, 1, 1000);
                }
            }
            if (++this.waveBlock == 32)
            {
                this.waveBlock = 0;
                // After the 32nd block, Waiting moves to Requesting and any other state to
                // Compleated.
                wg.NowStatus = wg.NowStatus == WaveGraphics.Status.Waiting ? WaveGraphics.Status.Requesting : WaveGraphics.Status.Compleated;
            }
            return true;
        }

        private bool GetFFTData(FFTParameter f)
        {
            int start = f.FFTdatas.Count;
            for (int i = 0; i < 64; i++)
            {
                f.FFTdatas.Add(new FFTData(start + i + 1, 0));
            }
            // Each call appends 64 entries numbered on from the last; for example, DataNum 256
            // would complete on the fourth call.
            f.NowStatus = f.FFTdatas.Count >= f.DataNum ? FFTParameter.Status.Compleated : FFTParameter.Status.Requested;
            return true;
        }

        /// <summary>A first-order response: gain falling with frequency, phase passing -45 degrees.</summary>
        private bool ExecFFT(FFTParameter f)
        {
            for (int i = 0; i < f.DataNum; i++)
            {
                f.OriginalOutput[i] = 1000;
                // Gain falls 0.01 per bin and phase 0.5 per bin, so the phase reaches -45 at bin
                // 90.
                f.DiffAmplitude[i] = -i * 0.01;
                f.DiffPhase[i] = -i * 0.5;
            }
            return true;
        }
    }
}
