using System;
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// One set of motor auto-setup data: the amplifier, its parameters, the measured wave and
    /// the linear auto-setup settings (step 2, command current response, step 3), as saved in a
    /// setup data file (.lms).
    /// </summary>
    public class MASFileData
    {
        public string FileName { get; set; }
        /// <summary>保存日時 (接続中のアンプは null)</summary>
        public DateTime? TimeStamp { get; set; }
        public AmpData AmpData { get; set; }
        public Parameters Parameters { get; set; } = new Parameters();
        public WaveGraphics WaveGraphics { get; set; } = new WaveGraphics();
        public List<LinearAutoSetupParameter> LinearAutoSetupParameter { get; set; } = new List<LinearAutoSetupParameter>();
    }
}
