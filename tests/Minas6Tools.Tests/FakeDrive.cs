using System.Collections.Generic;
using Minas6Tools.Drivers;
using Minas6ToolComm.Drivers;

namespace Minas6Tools.Tests
{
    /// <summary>
    /// Test helper: MockComm with an object table, so TestRunA5CiA can run its handshakes. The
    /// drive echoes the mode (0x22/0x09 into 0x22/0x0A), the polarity bits (0x33/0x36 into
    /// 0x33/0x51) and the control word (0x22/0x02 into 0x33/0x32).
    /// </summary>
    internal class FakeDrive : MockComm, IComm
    {
        private readonly Dictionary<int, int> objects = new Dictionary<int, int>();

        public FakeDrive(int status) : base(false)
        {
            Objects[Key(0x22, 0x03)] = status;
            IsServoOn = true;
        }

        public Dictionary<int, int> Objects => objects;

        public List<int[]> Writes { get; } = new List<int[]>();

        public static int Key(int assort, int no) => assort * 256 + no;

        public new bool SetObject(int assortment, int no, int value)
        {
            Writes.Add(new[] { assortment, no, value });
            objects[Key(assortment, no)] = value;
            return true;
        }

        public new bool GetObject(int assortment, int no, out int value)
        {
            int key = Key(assortment, no);
            if (key == Key(0x22, 0x0A)) key = Key(0x22, 0x09);
            if (key == Key(0x33, 0x51)) key = Key(0x33, 0x36);
            if (key == Key(0x33, 0x32)) key = Key(0x22, 0x02);
            objects.TryGetValue(key, out value);
            return true;
        }
    }
}
