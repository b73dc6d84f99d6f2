/*
 * Defines command classes that pass four constant bytes to A6CommandBase, plus a communication-log
 * command that builds its own request data and reads a result code from the reply.
 */
using System;
using System.Text;
using CyleVik.Models;
using SampleProject.Drivers.PANATERM7.A6Command;

namespace SampleProject.Drivers.WELVAREX7.A6Command
{
    #region StatusMonitor
    public class ComClearAlarmHistory : A6CommandBase
    {
        public ComClearAlarmHistory()
            : base(0x09, 0x03, 0x00, 0x01)
        {
        }
    }
    public class ComClearMultiTurn : A6CommandBase
    {
        public ComClearMultiTurn()
            : base(0x09, 0x0B, 0x00, 0x01)
        {
        }
    }
    public class ComClearSystemAlarmHistory : A6CommandBase
    {
        public ComClearSystemAlarmHistory()
            : base(0x09, 0x06, 0x00, 0x01)
        {
        }
    }
    #endregion

    #region Scope
    public class ComCommunicationLog : A6CommandBase
    {
        /// <summary>
        /// Only the motor number and start flag are set here; the four judge bytes stay zero unless
        /// set before GetDataSection runs.
        /// </summary>
        public ComCommunicationLog(int targetMotorNo, bool startLog)
            : base(0x0A, 0x0E, 0x08, 0x08)
        {
            TargetMotorNo = targetMotorNo;
            StartLog = startLog;
        }

        public bool StartLog { get; set; }

        public byte JudgeByteNo { get; set; }

        public byte JudgeByteMask { get; set; }

        public byte JudgeCondition { get; set; }

        public byte JudgeAfterDataNum { get; set; }

        public override byte[] GetDataSection()
        {
            byte[] data = new byte[ParameterSize];
            // BitConverter.GetBytes on a bool yields a single byte, 1 for true and 0 for false.
            byte[] startByte = BitConverter.GetBytes(StartLog);
            data[0] = startByte[0];
            // When stopping a log, bytes 1 to 4 stay zero whatever the judge properties hold.
            if (StartLog)
            {
                data[1] = JudgeByteNo;
                data[2] = JudgeByteMask;
                data[3] = JudgeCondition;
                data[4] = JudgeAfterDataNum;
            }
            return data;
        }

        public override bool SetDataSection(byte[] data)
        {
            // N+7 is Result No
            ErrorResultCode = data[7];
            // ErrorResultCode is taken from byte 7 before the base handling, so a reply shorter
            // than eight bytes throws here.
            return base.SetDataSection(data);
        }
    }
    #endregion
}
