// Stand-in for the DSOFile COM library (DSOFile.OleDocumentProperties), which is not to be had
// here: opens an OLE compound file (e.g. an .xls workbook) through OpenMcdf and reads the revision
// number and last-saved time from its SummaryInformation property set.
using System;
using System.IO;
using System.Text;
using OpenMcdf;

namespace DSOFile
{
    public enum dsoFileOpenOptions
    {
        dsoOptionDefault = 0
    }

    public class OleDocumentProperties
    {
        public SummaryProperties SummaryProperties { get; private set; }

        public void Open(string sfilename, bool ReadOnly = false, dsoFileOpenOptions Options = dsoFileOpenOptions.dsoOptionDefault)
        {
            using (var root = RootStorage.OpenRead(sfilename))
            {
                SummaryProperties = null;
                if (!root.TryOpenStream("\u0005SummaryInformation", out CfbStream stream)) return;
                using (stream)
                using (var copy = new MemoryStream())
                {
                    stream.CopyTo(copy);
                    SummaryProperties = SummaryProperties.Read(copy.ToArray());
                }
            }
        }

        public void Close(bool SaveBeforeClose = false)
        {
            SummaryProperties = null;
        }
    }

    /// <summary>The summary properties that the program reads.</summary>
    public class SummaryProperties
    {
        private const int PidCodePage = 1, PidRevNumber = 9, PidLastSaved = 13;
        private const int VtI2 = 2, VtLpstr = 0x1E, VtFiletime = 0x40;

        public string RevisionNumber { get; private set; } = "";
        public object DateLastSaved { get; private set; }

        internal static SummaryProperties Read(byte[] data)
        {
            // Property set stream: 28-byte header with the set count at 24, then FMTID (16 bytes)
            // and the offset of the first section; the section holds its size, the property count
            // and (id, offset) pairs with offsets from the section's start.
            var result = new SummaryProperties();
            int section = BitConverter.ToInt32(data, 28 + 16);
            int count = BitConverter.ToInt32(data, section + 4);
            int codePage = Encoding.Default.CodePage;
            for (int pass = 0; pass < 2; pass++)
                for (int i = 0; i < count; i++)
                {
                    int id = BitConverter.ToInt32(data, section + 8 + i * 8);
                    int at = section + BitConverter.ToInt32(data, section + 12 + i * 8);
                    int type = BitConverter.ToUInt16(data, at);
                    if (pass == 0 && id == PidCodePage && type == VtI2)
                        codePage = BitConverter.ToUInt16(data, at + 4);
                    else if (pass == 1 && id == PidRevNumber && type == VtLpstr)
                    {
                        int size = BitConverter.ToInt32(data, at + 4);
                        result.RevisionNumber = Encoding.GetEncoding(codePage).GetString(data, at + 8, size).TrimEnd('\0');
                    }
                    else if (pass == 1 && id == PidLastSaved && type == VtFiletime)
                        result.DateLastSaved = DateTime.FromFileTime(BitConverter.ToInt64(data, at + 4));
                }
            return result;
        }
    }
}
