/*
 * Reads encoder identity, status and turn counts through the A7 command set and resolves a
 * resolution from the shared encoder table, following the same steps as the A6 variant. Here only
 * Update or SetResolutionNum can set the values. The Encoder type below describes one table row:
 * its Code is matched against EncoderId, and its SingleTurn supplies ResolutionNum.
 */
using System;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A7Command;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;


namespace SampleProject.Model.DeviceInformation.EncoderInfo
{
    public class A7EncoderInfo : IEncoderInfo
    {
        private readonly Func<ICom> getCom = null;

        public A7EncoderInfo(Func<ICom> getComFunc)
        {
            this.getCom = getComFunc;
        }

        /// <summary>
        /// Private setters leave Update and SetResolutionNum as the only writers, and each value
        /// stays 0 until a successful read.
        /// </summary>
        public int EncoderId { get; private set; } = 0;
        public int Status { get; private set; } = 0;
        public int SingleTurn { get; private set; } = 0;
        public int MultiTurn { get; private set; } = 0;
        public int ResolutionNum { get; private set; } = 0;

        public string Resolution => this.ResolutionNum != 0 ? ResolutionNum.ToString() : "---";
        /// <summary>
        /// ResolutionNum is left out, so a resolution set only through SetResolutionNum still
        /// reports no data. For example, all four read values at 0 with ResolutionNum 17 gives
        /// false.
        /// </summary>
        public bool IsHaveData => this.EncoderId != 0 || this.Status != 0 || this.SingleTurn != 0 || this.MultiTurn != 0;

        public void Update()
        {
            this.EncoderId = 0;
            this.Status = 0;
            this.SingleTurn = 0;
            this.MultiTurn = 0;

            if (this.getCom == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "getCom is null"); return; }

            ICom com = this.getCom.Invoke();
            if (com == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "com is null"); return; }

            ComReadA7EncoderInfo command = new ComReadA7EncoderInfo();
            bool result = com.SendCommand(command);

            if (com != null && result)
            {
                this.EncoderId = command.EncoderId;
                this.Status = command.Status;
                this.SingleTurn = command.SingleTurn;
                this.MultiTurn = command.MultiTurn;

                var encoder = PanatermManager.Instance.GetEncoderDB()
                                             .FirstOrDefault(v => v.Code == this.EncoderId);
                // If several rows share the Code, FirstOrDefault takes the earliest, and no match
                // gives 0.
                this.ResolutionNum = encoder != null ? encoder.SingleTurn : 0;
            }
        }

        public void SetResolutionNum(int resolutionNum)
        {
            this.ResolutionNum = resolutionNum;
        }


    }

    public class Encoder
    {
        public int Code { get; set; }
        public string Name { get; set; }
        public int Bit { get; set; }
        public int SingleTurn { get; set; }
        public int Type { get; set; }
        public bool Status { get; set; }
    }
}
