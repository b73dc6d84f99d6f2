/*
 * Holds identification data for one servo amplifier: series name, amplifier number, serial number
 * and two lists of per-CPU version records. The constructor keeps references to the given lists,
 * so the caller and this object share them. CpuVer stores numeric major, minor and revision parts,
 * while CpuVerExt stores its version and revision as strings.
 */
using System.Collections.Generic;

namespace MotorAutoSetup.Model
{
    public class AmpData
    {
        public AmpData(string seriesName, string ampNum, string serialNum, List<CpuVer> listCpuVer, List<CpuVerExt> listCpuVerExt)
        {
            this.SeriesName = seriesName;
            this.AmpNum = ampNum;
            this.SerialNum = serialNum;
            this.ListCpuVer = listCpuVer;
            this.ListCpuVerExt = listCpuVerExt;
        }

        public string SeriesName { get; set; }
        public string AmpNum { get; set; }
        public string SerialNum { get; set; }
        public List<CpuVer> ListCpuVer { get; set; }
        public List<CpuVerExt> ListCpuVerExt { get; set; }

        public struct CpuVer
        {
            public bool Active;
            public short Major;
            public short Minor;
            public short Revision;
        }
        public struct CpuVerExt
        {
            public bool Active;
            public string Version;
            public string Revision;
        }
    }
}
