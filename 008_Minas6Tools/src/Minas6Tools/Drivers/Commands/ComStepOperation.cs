using System;

namespace Minas6Tools.Drivers.Commands
{
    /// <summary>
    /// テスト運転ステップ指令. 0x06_0x4: body [mode, count, move value (4), speed (2), time (2)],
    /// little endian; reply two bytes, current, maximum and minimum value (4 each) + error code.
    /// Mode: 0 end, 1 servo on, 3 CW, 5 CCW, 7 search, 8 stop, 9 error read (keep-alive).
    /// </summary>
    public class ComStepOperation : A6CommandBase
    {
        private readonly int mode;

        private readonly int count;

        private readonly int moveValue;

        private readonly int speed;

        private readonly int time;

        public ComStepOperation(int mode, int count, int moveValue, int speed, int time)
            : base(commandKind: 6, commandMode: 4, parameterSize: 10, responseSize: 15)
        {
            this.mode = mode;
            this.count = count;
            this.moveValue = moveValue;
            this.speed = speed;
            this.time = time;
        }

        public int NowValue { get; private set; }

        public int MaxValue { get; private set; }

        public int MinValue { get; private set; }

        public override byte[] GetDataSection()
        {
            byte[] command = new byte[this.ParameterSize];
            command[0] = (byte)this.mode;
            command[1] = (byte)this.count;
            Buffer.BlockCopy(BitConverter.GetBytes(this.moveValue), 0, command, 2, 4);
            Buffer.BlockCopy(BitConverter.GetBytes((short)this.speed), 0, command, 6, 2);
            Buffer.BlockCopy(BitConverter.GetBytes((short)this.time), 0, command, 8, 2);
            return command;
        }

        public override bool SetDataSection(byte[] data)
        {
            this.NowValue = BitConverter.ToInt32(data, 2);
            this.MaxValue = BitConverter.ToInt32(data, 6);
            this.MinValue = BitConverter.ToInt32(data, 10);
            return true;
        }
    }
}
